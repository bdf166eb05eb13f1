' Applies translated captions, tooltips and tags from an XML locale file to Windows Forms and
' Elegant.Ui controls, and exports the current control texts into an XML document for translation.
' SetCurrentLanguage parses the locale file into the module-level _LocaleForms dictionary, keyed
' by form name. InitFormLocale and the other Init* helpers then walk a form's controls, tree
' nodes, toolstrip buttons, grid columns and menu items, looking up each one by its Name in that
' form's set. The export methods walk the same kinds of trees and append flat label elements under
' a FORM or userControl element. SetCurrentLanguage must have succeeded before any Init* call,
' otherwise every lookup is skipped; LanguageRegistry separately loads id, index, name and locale
' records from app.page.info.xml once per process.
Imports System.IO
Imports System.Xml

Module FormLocalizer

    ''' <summary>
    ''' Maps a form's Name to the set of localized entries for that form. It is filled only by
    ''' SetCurrentLanguage, which clears it after a successful load, and it is read by every Init*
    ''' method. A form or control whose name has no entry is left exactly as it is.
    ''' </summary>
    Private _LocaleForms As New Generic.Dictionary(Of String, FormLabelsLocalizationSet)

    ''' <summary>
    ''' Sets the form title and then walks the top-level controls. TreeView and ToolStrip are
    ''' handled here directly through their nodes or items. Every other control is passed to
    ''' RecursiveInitFormLocale, which also handles nested containers.
    ''' </summary>
    Sub InitFormLocale(ByRef frm As Form)
        Dim frmName As String = frm.Name
        ' If the form's name is absent, nothing is changed, not even the title.
        If _LocaleForms.ContainsKey(frmName) Then
            frm.Text = _LocaleForms.Item(frmName).FormTitle
            For Each c As Control In frm.Controls
                If TypeOf c Is TreeView Then
                    Dim f As TreeView = c
                    For Each n As TreeNode In f.Nodes
                        RecursiveInitTreeFormLocale(n, frmName)
                    Next
                    ' Continue For skips RecursiveInitFormLocale for this control. As a result the
                    ' TreeView itself is not looked up by name and its child Controls are not
                    ' visited; only its nodes are localized.
                    Continue For
                End If
                If TypeOf c Is ToolStrip Then
                    Dim f As ToolStrip = c
                    For Each tsi As ToolStripItem In f.Items
                        InnerToolstripInitFormLocale(tsi, frmName)
                    Next
                    Continue For
                End If
                ' Other controls, including DataGridViews and Ribbons, reach their columns, tab
                ' pages and children through the recursive walker.
                RecursiveInitFormLocale(c, frmName)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Only ToolStripButton items are localized; all other item kinds pass through unchanged. The
    ''' entry's ControlText goes to ToolTipText, not Text, which mirrors RecurseToolstripItemXml,
    ''' where the exported text is taken from ToolTipText.
    ''' </summary>
    Sub InnerToolstripInitFormLocale(ByRef tsi As ToolStripItem, ByVal frmName As String)
        If _LocaleForms.ContainsKey(frmName) Then
            If TypeOf tsi Is ToolStripButton Then
                Dim nameCntr As String = tsi.Name
                Dim locClass As FormLabelsLocalization = _LocaleForms.Item(frmName).GetFormLabelsLocalizationByName(nameCntr)
                If locClass IsNot Nothing Then
                    tsi.ToolTipText = locClass.ControlText
                    ' VB string comparison treats Nothing as equal to String.Empty. So an empty or
                    ' missing tag leaves the item's existing Tag untouched instead of clearing it.
                    If locClass.ControlTag <> String.Empty Then tsi.Tag = locClass.ControlTag
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Called by RecursiveInitFormLocale once for each column of a DataGridView. The localized text
    ''' replaces the column's HeaderText.
    ''' </summary>
    Sub InnerDataGridColumnInitFormLocale(ByRef tsi As DataGridViewColumn, ByVal frmName As String)
        If _LocaleForms.ContainsKey(frmName) Then
            Dim nameCntr As String = tsi.Name
            Dim locClass As FormLabelsLocalization = _LocaleForms.Item(frmName).GetFormLabelsLocalizationByName(nameCntr)
            If locClass IsNot Nothing Then
                tsi.HeaderText = locClass.ControlText
                If locClass.ControlTag <> String.Empty Then tsi.Tag = locClass.ControlTag
            End If
        End If
    End Sub

    ''' <summary>
    ''' Walks depth first: a node is updated before its children, and the children are still visited
    ''' when the node itself has no entry. The lookup is keyed only by the node's Name within the
    ''' form's set.
    ''' </summary>
    Private Sub RecursiveInitTreeFormLocale(ByRef tn As TreeNode, ByVal frmName As String)
        If _LocaleForms.ContainsKey(frmName) Then
            Dim nameCntr As String = tn.Name
            Dim locClass As FormLabelsLocalization = _LocaleForms.Item(frmName).GetFormLabelsLocalizationByName(nameCntr)
            If locClass IsNot Nothing Then
                tn.Text = locClass.ControlText
                If locClass.ControlTag <> String.Empty Then tn.Tag = locClass.ControlTag
            End If
            For Each n As TreeNode In tn.Nodes
                RecursiveInitTreeFormLocale(n, frmName)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Branches on the control type. A Ribbon is not looked up itself; only its TabPages are
    ''' walked, and its Controls are not. A TreeView gets only its nodes. Anything else gets its
    ''' toolstrip items or grid columns first, then its own entry, then its child controls.
    ''' </summary>
    Sub RecursiveInitFormLocale(ByRef c As Control, ByVal frmName As String)

        ' The name is read before the branch and used only for this control's own lookup further
        ' down.
        Dim nameCntr As String = c.Name
        If TypeOf c Is Elegant.Ui.Ribbon Then
            Dim rib As Elegant.Ui.Ribbon = CType(c, Elegant.Ui.Ribbon)
            For Each ctl As Control In rib.TabPages
                RecursiveInitFormLocale(ctl, frmName)
            Next
        ElseIf TypeOf c Is TreeView Then
            Dim tv As TreeView = CType(c, TreeView)
            For Each n As TreeNode In tv.Nodes
                RecursiveInitTreeFormLocale(n, frmName)
            Next
        Else
            ' The ToolStrip and DataGridView tests are not exclusive with the lookup below. The
            ' strip or grid can also receive Text and Tag from an entry under its own name, and
            ' its child controls are still walked.
            If TypeOf c Is ToolStrip Then
                Dim tv As ToolStrip = CType(c, ToolStrip)
                For Each n As ToolStripItem In tv.Items
                    InnerToolstripInitFormLocale(n, frmName)
                Next
            End If
            If TypeOf c Is DataGridView Then
                Dim tv As DataGridView = CType(c, DataGridView)
                For Each n As DataGridViewColumn In tv.Columns
                    InnerDataGridColumnInitFormLocale(n, frmName)
                Next
            End If
            ' When the form is absent the own-entry step is skipped, but the recursion into child
            ' controls below still runs; each nested call then fails the same check.
            If _LocaleForms.ContainsKey(frmName) Then

                Dim locClass As FormLabelsLocalization = _LocaleForms.Item(frmName).GetFormLabelsLocalizationByName(nameCntr)
                If locClass IsNot Nothing Then
                    ' An Elegant.Ui.TextBox gets its Text replaced only when it is read-only, so
                    ' editable boxes keep their content. The screen tip and label text are set
                    ' whenever the entry supplies a non-null value.
                    If TypeOf c Is Elegant.Ui.TextBox Then
                        Dim txt As Elegant.Ui.TextBox = CType(c, Elegant.Ui.TextBox)
                        If txt.ReadOnly Then
                            txt.Text = locClass.ControlText
                        End If
                        If locClass.ControlTipDescription IsNot Nothing Then txt.ScreenTip.Text = locClass.ControlTipDescription
                        If locClass.ControlDescription IsNot Nothing Then txt.LabelText = locClass.ControlDescription
                    Else
                        ' Every non-TextBox control has its Text overwritten, even when
                        ' ControlText is empty. The type checks that follow are independent Ifs,
                        ' so each control receives only the extra fields its type exposes.
                        c.Text = locClass.ControlText
                        If TypeOf c Is Elegant.Ui.Button Then
                            Dim b As Elegant.Ui.Button = CType(c, Elegant.Ui.Button)
                            If locClass.ControlTipCaption IsNot Nothing Then b.ScreenTip.Caption = locClass.ControlTipCaption
                            If locClass.ControlTipDescription IsNot Nothing Then b.ScreenTip.Text = locClass.ControlTipDescription
                            If locClass.ControlDescription IsNot Nothing Then b.DescriptionText = locClass.ControlDescription
                        End If
                        If TypeOf c Is Elegant.Ui.ToggleButton Then
                            Dim b As Elegant.Ui.ToggleButton = CType(c, Elegant.Ui.ToggleButton)
                            If locClass.ControlTipCaption IsNot Nothing Then b.ScreenTip.Caption = locClass.ControlTipCaption
                            If locClass.ControlTipDescription IsNot Nothing Then b.ScreenTip.Text = locClass.ControlTipDescription
                            If locClass.ControlDescription IsNot Nothing Then b.DescriptionText = locClass.ControlDescription
                        End If
                        If TypeOf c Is Elegant.Ui.DropDown Then
                            Dim b As Elegant.Ui.DropDown = CType(c, Elegant.Ui.DropDown)
                            If locClass.ControlTipCaption IsNot Nothing Then b.ScreenTip.Caption = locClass.ControlTipCaption
                            If locClass.ControlTipDescription IsNot Nothing Then b.ScreenTip.Text = locClass.ControlTipDescription
                            If locClass.ControlDescription IsNot Nothing Then b.DescriptionText = locClass.ControlDescription
                        End If
                        ' SplitButton receives only the screen tip caption and text, with no
                        ' DescriptionText. Label, below, gets the same two fields.
                        If TypeOf c Is Elegant.Ui.SplitButton Then
                            Dim b As Elegant.Ui.SplitButton = CType(c, Elegant.Ui.SplitButton)
                            If locClass.ControlTipCaption IsNot Nothing Then b.ScreenTip.Caption = locClass.ControlTipCaption
                            If locClass.ControlTipDescription IsNot Nothing Then b.ScreenTip.Text = locClass.ControlTipDescription
                        End If
                        If TypeOf c Is Elegant.Ui.Label Then
                            Dim lbl As Elegant.Ui.Label = CType(c, Elegant.Ui.Label)
                            If locClass.ControlTipCaption IsNot Nothing Then lbl.ScreenTip.Caption = locClass.ControlTipCaption
                            If locClass.ControlTipDescription IsNot Nothing Then lbl.ScreenTip.Text = locClass.ControlTipDescription
                        End If

                        ' Tag is assigned only on this non-TextBox path, and only when the entry's
                        ' tag is non-empty.
                        If locClass.ControlTag <> String.Empty Then c.Tag = locClass.ControlTag
                    End If
                End If
            End If
            ' Children are visited after the parent's own entry has been applied, using the same
            ' form name throughout.
            For Each ctl As Control In c.Controls
                RecursiveInitFormLocale(ctl, frmName)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Applies an entry to a single ToolStripMenuItem. Unlike InitMenuItem, it does not descend
    ''' into sub-items, so each item has to be passed in separately.
    ''' </summary>
    Sub InitToolMenuItem(ByRef tm As ToolStripMenuItem, ByVal frmName As String)

        If _LocaleForms.ContainsKey(frmName) Then

            Dim nameCntr As String = tm.Name
            Dim locClass As FormLabelsLocalization = _LocaleForms.Item(frmName).GetFormLabelsLocalizationByName(nameCntr)
            If locClass IsNot Nothing Then
                tm.Text = locClass.ControlText
                If locClass.ControlTag <> String.Empty Then tm.Tag = locClass.ControlTag
            End If

        End If

    End Sub
    ''' <summary>
    ''' Applies an entry to a MenuItem and then recurses through its MenuItems. The sub-items are
    ''' visited even when the parent has no entry.
    ''' </summary>
    Sub InitMenuItem(ByRef tm As MenuItem, ByVal frmName As String)

        If _LocaleForms.ContainsKey(frmName) Then

            Dim nameCntr As String = tm.Name
            Dim locClass As FormLabelsLocalization = _LocaleForms.Item(frmName).GetFormLabelsLocalizationByName(nameCntr)
            If locClass IsNot Nothing Then
                tm.Text = locClass.ControlText
                If locClass.ControlTag <> String.Empty Then tm.Tag = locClass.ControlTag
            End If
            For Each m As MenuItem In tm.MenuItems
                InitMenuItem(m, frmName)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Builds the locale path from ProjectFolder, the Locale subfolder and ActiveModel.FileName. If
    ''' that file is missing it warns and falls back to 1.xml in the same folder. It returns False
    ''' if loading fails and True once the dictionary has been rebuilt.
    ''' </summary>
    Function SetCurrentLanguage(ByVal languageValue As Integer) As Boolean
        Dim LanguageFileName As String = UnitConversions.ProjectFolder & "\Locale\"
        LanguageFileName &= UnitConversions.ActiveModel.FileName
        ' The fallback file is not checked for existence. If it is also missing, Load throws and
        ' the Catch below returns False.
        If IO.File.Exists(LanguageFileName) = False Then
            MessageBox.Show(".xml not found", "Unable to load language", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            LanguageFileName = UnitConversions.ProjectFolder & "\Locale\1.xml"
        End If

        Dim xdoc As New System.Xml.XmlDocument
        Try
            xdoc.Load(LanguageFileName)

        Catch ex As Exception
            MessageBox.Show("Unable to load language file ", "Unable to load language", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End Try
        ' Clearing only after a successful Load means a failed load keeps the previously loaded
        ' language in place.
        _LocaleForms.Clear()
        ' Each child of the document's first node is treated as a form record. The loader reads
        ' only its name and text attributes, not its element name, so both FORM and userControl
        ' records from the export load the same way.
        Dim root As XmlElement = xdoc.FirstChild
        For Each r As XmlElement In root.ChildNodes
            Dim fls As FormLabelsLocalizationSet = Nothing
            If TypeOf r Is XmlElement Then
                ' A record missing either attribute throws a NullReferenceException here, which is
                ' not caught. Because the dictionary has already been cleared, it is then left
                ' partly filled.
                Dim frmname As String = r.Attributes.Item("name").Value
                Dim frmTitle As String = r.Attributes.Item("text").Value

                ' When form names repeat, the first record wins. For a later duplicate fls stays
                ' Nothing, so its control entries are dropped at the AddControl check below.
                If Not _LocaleForms.ContainsKey(frmname) Then
                    fls = New FormLabelsLocalizationSet(frmname)
                    fls.FormTitle = frmTitle
                    _LocaleForms.Add(frmname, fls)

                End If
                For Each c As XmlElement In r.ChildNodes
                    If TypeOf c Is XmlElement Then
                        Dim cname As String = ""
                        Dim ctext As String = ""
                        Dim ctooltipcaption As String = ""
                        Dim ctooltiptext As String = ""
                        Dim ctoolstriptext As String = ""
                        Dim ctag As String = ""
                        Dim cvalue As String = ""
                        ' GetElementsByTagName searches all descendants and only the first match
                        ' is used; absent tags leave "". The value of name goes into ctext,
                        ' controlCaption into cname, controlDescription into ctoolstriptext and
                        ' text into cvalue. Because these are passed to AddControl by position,
                        ' the argument order decides which field each value feeds.
                        If c.GetElementsByTagName("name").Count > 0 Then
                            ctext = c.GetElementsByTagName("name").Item(0).InnerText
                        End If
                        If c.GetElementsByTagName("controlTooltipDescription").Count > 0 Then
                            ctooltiptext = c.GetElementsByTagName("controlTooltipDescription").Item(0).InnerText
                        End If
                        If c.GetElementsByTagName("controlCaption").Count > 0 Then
                            cname = c.GetElementsByTagName("controlCaption").Item(0).InnerText
                        End If
                        If c.GetElementsByTagName("controlTooltipCaption").Count > 0 Then
                            ctooltipcaption = c.GetElementsByTagName("controlTooltipCaption").Item(0).InnerText
                        End If
                        If c.GetElementsByTagName("controlDescription").Count > 0 Then
                            ctoolstriptext = c.GetElementsByTagName("controlDescription").Item(0).InnerText
                        End If
                        If c.GetElementsByTagName("controlTag").Count > 0 Then
                            ctag = c.GetElementsByTagName("controlTag").Item(0).InnerText
                        End If
                        If c.GetElementsByTagName("text").Count > 0 Then
                            cvalue = c.GetElementsByTagName("text").Item(0).InnerText
                        End If

                        If fls IsNot Nothing Then
                            ' Example: an entry containing only a name element "btnOk" and a text
                            ' element "OK" is added with ctext "btnOk", cvalue "OK" and every
                            ' other argument "".
                            fls.AddControl(ctext, ctooltiptext, cname, ctooltipcaption, ctoolstriptext, ctag, cvalue)
                        End If

                    End If
                Next
            End If
        Next
        ' Returns True even when the root holds no form records, leaving the dictionary empty.
        Return True

    End Function

    ''' <summary>
    ''' Creates a RECORDs root element and constructs each listed form or control through a
    ''' constructor that takes the shared document and root, disposing it immediately afterwards.
    ''' Each block catches its own exception and writes it to the console, so one failure does not
    ''' stop the rest. At the end the document is saved as Forms_label_export.xml in ProjectFolder.
    ''' </summary>
    Sub ExportControlForLocalization(ByRef frm As FRM_Main)

        Dim xdoc As New XmlDocument
        Dim root As XmlElement = xdoc.CreateElement("RECORDs")
        xdoc.AppendChild(root)

        Try
            ' Nothing in this method removes nodes from the shared root. Whatever a constructor
            ' appended before throwing therefore stays in the exported document.
            Dim ffdr As New ESTform_DR_qC(xdoc, root)
            ffdr.Dispose()
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try
        Try
            Dim ffdr As New ESTForm_DR_qC_Baldi(xdoc, root)
            ffdr.Dispose()
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try
        Try
            Dim ffdr As New ESTform_EloadomDR(xdoc, root)
            ffdr.Dispose()
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try
        Try
            Dim ffdr As New ESTform_EsoilfromQc(xdoc, root)
            ffdr.Dispose()
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try
        Try
            Dim ffdr As New ESTform_EU_OCR_PI(xdoc, root)
            ffdr.Dispose()
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try
        Try
            Dim ffdr As New ESTform_EvcNspt(xdoc, root)
            ffdr.Dispose()
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try
        Try
            Dim ffdr As New ESTform_FpeakFromDR_Bolton(xdoc, root)
            ffdr.Dispose()
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try
        Try
            Dim ffdr As New ESTform_FRcv_from_PI(xdoc, root)
            ffdr.Dispose()
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try

        Try
            Dim ffdr As New ESTform_FrPeakRalnelor(xdoc, root)
            ffdr.Dispose()
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try
        Try
            Dim ffdr As New ESTform_N60(xdoc, root)
            ffdr.Dispose()
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try
        Try
            Dim ffdr As New ESTform_SuNkPI(xdoc, root)
            ffdr.Dispose()
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try
        Try
            Dim ffdr As New ESTform_Su_PI_OCR(xdoc, root)
            ffdr.Dispose()
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try
        Try
            Dim ffdr As New ESTform_TiebackBond(xdoc, root)
            ffdr.Dispose()
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try
        Try
            ' From here on the console receives ex.ToString, which includes the stack trace,
            ' rather than only the message.
            Dim ffdr As New LayerData(xdoc, root)
            ffdr.Dispose()
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
        End Try
        Try
            Dim ffdr As New ProjectData(xdoc, root)
            ffdr.Dispose()
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
        End Try
        Try
            Dim ffdr As New SoilData(xdoc, root)
            ffdr.Dispose()
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
        End Try

        Try
            Dim ffdr As New FRM_Helical(xdoc, root)
            ffdr.Dispose()
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
        End Try
        Try
            Dim ff As New FRM_CPT2(xdoc, root)
            ff.Dispose()

        Catch ex As Exception
            Console.WriteLine(ex.ToString)
        End Try

        ' MessageBox.Show is modal, so the file is saved only after the box is dismissed. An
        ' exception from Save is not caught here.
        MessageBox.Show("done!")
        xdoc.Save(UnitConversions.ProjectFolder & "\Forms_label_export.xml")


    End Sub
    ''' <summary>
    ''' aggiunge nell'XmlDocument l'user control 
    ''' </summary>
    ''' <param name="uc"></param>
    ''' <param name="doc"></param>
    ''' <param name="elem"></param>
    ''' <returns></returns>
    Function AddUserControlToXml(ByRef uc As UserControl, ByRef doc As XmlDocument, ByRef elem As XmlElement) As XmlElement

        ' The new element is appended to elem before the children are walked, so their label
        ' elements end up inside it. The caller gets the element back to append further entries.
        Dim UserControlElement As XmlElement = doc.CreateElement("userControl")
        Dim cnameattr As XmlAttribute = doc.CreateAttribute("name")
        cnameattr.Value = uc.Name
        UserControlElement.Attributes.Append(cnameattr)

        cnameattr = doc.CreateAttribute("text")
        cnameattr.Value = uc.Text
        UserControlElement.Attributes.Append(cnameattr)

        elem.AppendChild(UserControlElement)

        For Each c As Control In uc.Controls
            RecurseControlXml(c, doc, UserControlElement)
        Next

        Return UserControlElement

    End Function
    ''' <summary>
    ''' aggiunge nell'XmlDocument il form
    ''' </summary>
    ''' <param name="frm"></param>
    ''' <param name="doc"></param>
    ''' <param name="elem"></param>
    ''' <returns></returns>
    Function AddControlFormToXml(ByRef frm As Form, ByRef doc As XmlDocument, ByRef elem As XmlElement) As XmlElement

        ' Produces the same shape as AddUserControlToXml, with name and text attributes, which are
        ' the only parts of a record that SetCurrentLanguage reads.
        Dim FormElement As XmlElement = doc.CreateElement("FORM")
        Dim FormNameAttr As XmlAttribute = doc.CreateAttribute("name")
        FormNameAttr.Value = frm.Name
        FormElement.Attributes.Append(FormNameAttr)

        FormNameAttr = doc.CreateAttribute("text")
        FormNameAttr.Value = frm.Text
        FormElement.Attributes.Append(FormNameAttr)

        elem.AppendChild(FormElement)
        ' Only frm.Controls is walked here. Menu items are exported through
        ' RecurseToolMenuItemItemXml and RecurseMenuItemItemXml, which are called separately.
        For Each c As Control In frm.Controls
            RecurseControlXml(c, doc, FormElement)
        Next

        Return FormElement

    End Function
    ''' <summary>
    ''' cicla sui controlli
    ''' </summary>
    ''' <param name="c"></param>
    ''' <param name="doc"></param>
    ''' <param name="elem"></param>
    Sub RecurseControlXml(ByRef c As Control, ByRef doc As XmlDocument, ByRef elem As XmlElement)

        ' Classifies the control into a node type, writes one label element for it unless it is
        ' excluded or unnamed, then recurses. Every label is appended flat to elem rather than
        ' nested under its parent's label.
        Dim excluded As Boolean = False
        Dim preamb As String = ""
        Dim csubj As String = ""

        Dim ctext As String = ""
        Dim cdescription As String = ""
        Dim ctooltipcaption As String = ""
        Dim ctooltiptext As String = ""

        ' The ElseIf chain is evaluated in order and the first matching test sets preamb. Or is
        ' non-short-circuit, but both operands are plain type tests.
        If TypeOf c Is TabPage Or TypeOf c Is Elegant.Ui.RibbonTabPage Then
            preamb = "TABPAGE"
        ElseIf TypeOf c Is Label Or TypeOf c Is Elegant.Ui.Label Then
            preamb = "LABEL"
        ElseIf TypeOf c Is Elegant.Ui.Ribbon Then
            preamb = "RIBBON"
        ElseIf TypeOf c Is TextBox Or TypeOf c Is Elegant.Ui.TextBox Then
            preamb = "TEXTBOX"
            ' Only the Elegant.Ui.TextBox supplies extra fields here. Its LabelText goes into
            ' cdescription and its ScreenTip.Text into ctooltipcaption.
            If TypeOf c Is Elegant.Ui.TextBox Then
                Dim Rtextbox As Elegant.Ui.TextBox = CType(c, Elegant.Ui.TextBox)
                cdescription = Rtextbox.LabelText
                ctooltipcaption = Rtextbox.ScreenTip.Text
            End If

        ElseIf TypeOf c Is Elegant.Ui.Button Then
            preamb = "BUTTON"
            Dim rb As Elegant.Ui.Button = c
            ' These null checks keep the defaults at "" for a missing description or screen tip,
            ' so the Replace calls below never run on Nothing.
            If rb.DescriptionText IsNot Nothing Then
                cdescription = rb.DescriptionText
            End If

            If rb.ScreenTip IsNot Nothing Then
                If rb.ScreenTip.Caption IsNot Nothing Then
                    ctooltipcaption = rb.ScreenTip.Caption
                End If

                If rb.ScreenTip.Text IsNot Nothing Then
                    ctooltiptext = rb.ScreenTip.Text
                End If
            End If

        ElseIf TypeOf c Is Elegant.Ui.ToggleButton Then
            preamb = "TOGGLEBUTTON"
            Dim rb As Elegant.Ui.ToggleButton = c
            If rb.DescriptionText IsNot Nothing Then
                cdescription = rb.DescriptionText
            End If

            If rb.ScreenTip IsNot Nothing Then
                If rb.ScreenTip.Caption IsNot Nothing Then
                    ctooltipcaption = rb.ScreenTip.Caption
                End If

                If rb.ScreenTip.Text IsNot Nothing Then
                    ctooltiptext = rb.ScreenTip.Text
                End If
            End If

        ElseIf TypeOf c Is Button Then
            preamb = "BUTTON"
        ElseIf TypeOf c Is Elegant.Ui.RadioButton Or TypeOf c Is RadioButton Then
            preamb = "RADIOBUTTON"
        ElseIf TypeOf c Is Elegant.Ui.CheckBox Or TypeOf c Is CheckBox Then
            preamb = "CHECKBOX"
        ElseIf TypeOf c Is GroupBox Then
            preamb = "GROUPBOX"
        ElseIf TypeOf c Is Elegant.Ui.RibbonGroup Then
            preamb = "RIBBONGROUP"
        ElseIf TypeOf c Is TreeView Then
            ' TREE, LISTVIEW, TOOLSTRIP and DATAGRID are excluded from writing a label of their
            ' own. The tree nodes, toolstrip items and grid columns are still exported by the
            ' branches after the recursion.
            preamb = "TREE"
            excluded = True
        ElseIf TypeOf c Is ListView Then
            preamb = "LISTVIEW"
            excluded = True
        ElseIf TypeOf c Is Elegant.Ui.DropDown Then
            preamb = "COMBOBOX"
        ElseIf TypeOf c Is ToolStrip Then
            preamb = "TOOLSTRIP"
            excluded = True
        ElseIf TypeOf c Is DataGridView Then
            preamb = "DATAGRID"
            excluded = True
        ElseIf TypeOf c Is Elegant.Ui.SplitButton Then
            preamb = "SPLITBUTTON"
        Else
            ' Unrecognised types, such as panels, are not written, but they are still recursed
            ' into so that named controls nested inside them are found.
            excluded = True
        End If

        csubj = c.Name
        ctext = c.Text

        Dim ctag As String = ""
        ' A non-null Tag is exported as its ToString value; a null Tag exports as "".
        If c.Tag IsNot Nothing Then ctag = c.Tag.ToString


        ' Unnamed controls are skipped because the loader matches entries by name. Their children
        ' are still visited below.
        If excluded = False And csubj <> "" Then
            ' Any exception while building the element is swallowed. That control's label is then
            ' missing, but the traversal carries on.
            Try
                Dim labelStradaElement As XmlElement = doc.CreateElement("label")

                Dim preambElement As XmlElement = doc.CreateElement("nodetype")
                preambElement.InnerText = preamb
                labelStradaElement.AppendChild(preambElement)

                Dim csubjElement As XmlElement = doc.CreateElement("id")
                csubjElement.InnerText = csubj
                labelStradaElement.AppendChild(csubjElement)

                Dim ctextElement As XmlElement = doc.CreateElement("text")
                ' Text, description and tooltip fields pass through Replace with ChrW(92) mapped
                ' to ChrW(47). The tag is written unchanged.
                ctextElement.InnerText = ctext.Replace(ChrW(92), ChrW(47))
                labelStradaElement.AppendChild(ctextElement)

                ' Field mapping: cdescription goes to controlCaption, ctooltipcaption goes to
                ' controlTooltipDescription and ctooltiptext goes to controlDescription. These are
                ' the same element names that SetCurrentLanguage reads back.
                Dim cdescriptionElement As XmlElement = doc.CreateElement("controlCaption")
                cdescriptionElement.InnerText = cdescription.Replace(ChrW(92), ChrW(47))
                labelStradaElement.AppendChild(cdescriptionElement)

                Dim ctooltipcaptionElement As XmlElement = doc.CreateElement("controlTooltipDescription")
                ctooltipcaptionElement.InnerText = ctooltipcaption.Replace(ChrW(92), ChrW(47))
                labelStradaElement.AppendChild(ctooltipcaptionElement)

                Dim ctooltiptextElement As XmlElement = doc.CreateElement("controlDescription")
                ctooltiptextElement.InnerText = ctooltiptext.Replace(ChrW(92), ChrW(47))
                labelStradaElement.AppendChild(ctooltiptextElement)

                Dim ctagElement As XmlElement = doc.CreateElement("controlTag")
                ctagElement.InnerText = ctag
                labelStradaElement.AppendChild(ctagElement)

                elem.AppendChild(labelStradaElement)

            Catch ex As Exception

            End Try

        End If

        ' Child controls are exported into the same elem, which keeps the output flat under the
        ' FORM or userControl element.
        For Each cx As Control In c.Controls
            RecurseControlXml(cx, doc, elem)
        Next


        ' For a Ribbon, the TabPages collection is walked in addition to Controls.
        If preamb = "RIBBON" Then
            Dim current As Elegant.Ui.Ribbon = c
            For Each ctl As Control In current.TabPages
                RecurseControlXml(ctl, doc, elem)
            Next
        End If

        If preamb = "DATAGRID" Then
            Dim current As DataGridView = c
            For Each col As DataGridViewColumn In current.Columns
                AddGridColumnNodeXml(col, doc, elem)
            Next


        End If

        If preamb = "TREE" Then
            Dim current As TreeView = c
            For Each nd As TreeNode In current.Nodes
                RecurseTreeNodeXml(nd, doc, elem)

            Next
        End If

        ' COMBOBOX items are enumerated as Control instances and passed back into this method.
        If preamb = "COMBOBOX" Then
            Dim current As Elegant.Ui.ComboBox = c
            For Each ctr As Control In current.Items
                RecurseControlXml(ctr, doc, elem)
            Next
        End If

        ' Toolstrip items go to RecurseToolstripItemXml, which writes only named ToolStripButtons.
        If preamb = "TOOLSTRIP" Then
            Dim current As ToolStrip = c
            For Each tsi As ToolStripItem In current.Items
                RecurseToolstripItemXml(tsi, doc, elem)
            Next
        End If


    End Sub

    ''' <summary>
    ''' cicla sui treenodes
    ''' </summary>
    ''' <param name="tn"></param>
    ''' <param name="doc"></param>
    ''' <param name="elem"></param>
    Private Sub RecurseTreeNodeXml(ByRef tn As TreeNode, ByRef doc As XmlDocument, ByRef elem As XmlElement)
        ' Writes a treenode element for a named node and then recurses into its children, even for
        ' an unnamed node. The output stays flat under elem, in depth-first order.
        Dim preamb As String = "TREENODE"
        Dim csubj As String = tn.Name
        Dim ctext As String
        Dim ctag As String

        Dim ctooltiptext As String = tn.ToolTipText

        If csubj <> "" Then
            ctext = tn.Text
            ctag = ""
            If tn.Tag IsNot Nothing Then ctag = tn.Tag.ToString
            Dim labelStradaElement As XmlElement = doc.CreateElement("treenode")

            Dim preambElement As XmlElement = doc.CreateElement("nodetype")
            preambElement.InnerText = preamb
            labelStradaElement.AppendChild(preambElement)

            Dim csubjElement As XmlElement = doc.CreateElement("name")
            csubjElement.InnerText = csubj
            labelStradaElement.AppendChild(csubjElement)

            Dim ctextElement As XmlElement = doc.CreateElement("text")
            ' Text and tooltip pass through Replace with ChrW(124) mapped to ChrW(94). The tag is
            ' written unchanged.
            ctextElement.InnerText = ctext.Replace(ChrW(124), ChrW(94))
            labelStradaElement.AppendChild(ctextElement)


            Dim ctooltiptextElement As XmlElement = doc.CreateElement("controlTooltipDescription")
            ctooltiptextElement.InnerText = ctooltiptext.Replace(ChrW(124), ChrW(94))
            labelStradaElement.AppendChild(ctooltiptextElement)

            Dim ctagElement As XmlElement = doc.CreateElement("controlTag")
            ctagElement.InnerText = ctag
            labelStradaElement.AppendChild(ctagElement)

            elem.AppendChild(labelStradaElement)
        End If
        For Each n As TreeNode In tn.Nodes
            RecurseTreeNodeXml(n, doc, elem)
        Next

    End Sub

    ''' <summary>
    ''' cicla sui toolstripItems
    ''' </summary>
    ''' <param name="tsi"></param>
    ''' <param name="doc"></param>
    ''' <param name="elem"></param>
    Sub RecurseToolstripItemXml(ByRef tsi As ToolStripItem, ByRef doc As XmlDocument, ByRef elem As XmlElement)
        ' Writes an element only for a named ToolStripButton. Both text and
        ' controlTooltipDescription come from ToolTipText, matching InnerToolstripInitFormLocale,
        ' which writes the localized text back into ToolTipText.
        Dim preamb As String = "TOOLSTRIPITEM"
        Dim csubj As String = tsi.Name
        Dim ctext As String
        Dim ctag As String
        Dim ctooltiptext As String = tsi.ToolTipText

        If csubj <> String.Empty And TypeOf tsi Is ToolStripButton Then
            ctext = tsi.ToolTipText()
            ctag = ""
            If tsi.Tag IsNot Nothing Then ctag = tsi.Tag.ToString
            Dim labelStradaElement As XmlElement = doc.CreateElement("toolstripitem")

            Dim preambElement As XmlElement = doc.CreateElement("nodetype")
            preambElement.InnerText = preamb
            labelStradaElement.AppendChild(preambElement)

            Dim csubjElement As XmlElement = doc.CreateElement("name")
            csubjElement.InnerText = csubj
            labelStradaElement.AppendChild(csubjElement)

            Dim ctextElement As XmlElement = doc.CreateElement("text")
            ' Here the Replace maps ChrW(58) to ChrW(124) in both fields.
            ctextElement.InnerText = ctext.Replace(ChrW(58), ChrW(124))
            labelStradaElement.AppendChild(ctextElement)

            Dim ctooltiptextElement As XmlElement = doc.CreateElement("controlTooltipDescription")
            ctooltiptextElement.InnerText = ctooltiptext.Replace(ChrW(58), ChrW(124))
            labelStradaElement.AppendChild(ctooltiptextElement)

            Dim ctagElement As XmlElement = doc.CreateElement("controlTag")
            ctagElement.InnerText = ctag
            labelStradaElement.AppendChild(ctagElement)

            elem.AppendChild(labelStradaElement)
        End If

    End Sub

    ''' <summary>
    ''' Always writes one element, even when Name is empty. It does not descend into the item's
    ''' sub-items.
    ''' </summary>
    Sub RecurseToolMenuItemItemXml(ByRef tm As ToolStripMenuItem, ByRef doc As XmlDocument, ByRef elem As XmlElement)
        Dim preamb As String = "TOOLSTRIPMENUITEM"
        Dim csubj As String = tm.Name

        Dim ctext As String = tm.Text
        Dim ctooltipText As String = ""
        ' The null check keeps ctooltipText at "" so the Replace below never runs on Nothing.
        If tm.ToolTipText IsNot Nothing Then
            ctooltipText = tm.ToolTipText
        End If

        Dim ctag As String = ""
        If tm.Tag IsNot Nothing Then ctag = tm.Tag.ToString



        Dim labelStradaElement As XmlElement = doc.CreateElement("toolstripmenuitem")

        Dim preambElement As XmlElement = doc.CreateElement("nodetype")
        preambElement.InnerText = preamb
        labelStradaElement.AppendChild(preambElement)

        Dim csubjElement As XmlElement = doc.CreateElement("name")
        csubjElement.InnerText = csubj
        labelStradaElement.AppendChild(csubjElement)

        Dim ctextElement As XmlElement = doc.CreateElement("text")
        ' The Replace maps ChrW(45) to ChrW(59) in text and tooltip.
        ctextElement.InnerText = ctext.Replace(ChrW(45), ChrW(59))
        labelStradaElement.AppendChild(ctextElement)

        Dim ctooltiptextElement As XmlElement = doc.CreateElement("controlTooltipDescription")
        ctooltiptextElement.InnerText = ctooltipText.Replace(ChrW(45), ChrW(59))
        labelStradaElement.AppendChild(ctooltiptextElement)

        Dim ctagElement As XmlElement = doc.CreateElement("controlTag")
        ctagElement.InnerText = ctag
        labelStradaElement.AppendChild(ctagElement)

        elem.AppendChild(labelStradaElement)


    End Sub
    ''' <summary>
    ''' Always writes one menuitem element with an empty tooltip field. It does not recurse into
    ''' MenuItems, unlike InitMenuItem.
    ''' </summary>
    Sub RecurseMenuItemItemXml(ByRef tm As MenuItem, ByRef doc As XmlDocument, ByRef elem As XmlElement)
        Dim preamb As String = "MENUITEM"
        Dim csubj As String = tm.Name

        Dim ctooltipText As String = ""
        Dim ctext As String = tm.Text

        Dim ctag As String = ""
        If tm.Tag IsNot Nothing Then ctag = tm.Tag.ToString

        Dim labelStradaElement As XmlElement = doc.CreateElement("menuitem")

        Dim preambElement As XmlElement = doc.CreateElement("nodetype")
        preambElement.InnerText = preamb
        labelStradaElement.AppendChild(preambElement)

        Dim csubjElement As XmlElement = doc.CreateElement("name")
        csubjElement.InnerText = csubj
        labelStradaElement.AppendChild(csubjElement)

        Dim ctextElement As XmlElement = doc.CreateElement("text")
        ' The Replace maps ChrW(49) to ChrW(55) in text and tooltip.
        ctextElement.InnerText = ctext.Replace(ChrW(49), ChrW(55))
        labelStradaElement.AppendChild(ctextElement)

        Dim ctooltiptextElement As XmlElement = doc.CreateElement("controlTooltipDescription")
        ctooltiptextElement.InnerText = ctooltipText.Replace(ChrW(49), ChrW(55))
        labelStradaElement.AppendChild(ctooltiptextElement)

        Dim ctagElement As XmlElement = doc.CreateElement("controlTag")
        ctagElement.InnerText = ctag
        labelStradaElement.AppendChild(ctagElement)

        elem.AppendChild(labelStradaElement)


    End Sub


    ''' <summary>
    ''' Writes one element per named column, using HeaderText as the text. The tooltip field is
    ''' always "", and the element is named DATAGRID even though its node type is COLUMN.
    ''' </summary>
    Private Sub AddGridColumnNodeXml(ByRef column As DataGridViewColumn, ByRef doc As XmlDocument, ByRef elem As XmlElement)

        Dim preamb As String = "COLUMN"
        Dim csubj As String = column.Name


        Dim ctooltiptext As String = ""

        If csubj <> String.Empty Then
            Dim ctext As String = column.HeaderText
            Dim ctag As String = ""
            If column.Tag IsNot Nothing Then ctag = column.Tag.ToString


            Dim labelStradaElement As XmlElement = doc.CreateElement("DATAGRID")


            Dim preambElement As XmlElement = doc.CreateElement("nodetype")
            preambElement.InnerText = preamb
            labelStradaElement.AppendChild(preambElement)

            Dim csubjElement As XmlElement = doc.CreateElement("name")
            csubjElement.InnerText = csubj
            labelStradaElement.AppendChild(csubjElement)

            Dim ctextElement As XmlElement = doc.CreateElement("text")
            ' The Replace maps ChrW(255) to ChrW(250). The tooltip is always empty, so its Replace
            ' has no effect.
            ctextElement.InnerText = ctext.Replace(ChrW(255), ChrW(250))
            labelStradaElement.AppendChild(ctextElement)

            Dim ctooltiptextElement As XmlElement = doc.CreateElement("controlTooltipDescription")
            ctooltiptextElement.InnerText = ctooltiptext.Replace(ChrW(255), ChrW(250))
            labelStradaElement.AppendChild(ctooltiptextElement)

            Dim ctagElement As XmlElement = doc.CreateElement("controlTag")
            ctagElement.InnerText = ctag
            labelStradaElement.AppendChild(ctagElement)

            elem.AppendChild(labelStradaElement)
        End If

    End Sub

    ''' <summary>
    ''' Holds shared language tables loaded from app.page.info.xml: one keyed by id and one keyed by
    ''' idx. The initialized flag makes initialize load only once per process.
    ''' </summary>
    Public Class LanguageRegistry
        Private Shared initialized As Boolean = False
        Private Shared languagesById As New Generic.Dictionary(Of Integer, LanguageInfo)
        Private Shared languagesByIndex As New Generic.Dictionary(Of Integer, LanguageInfo)
        ''' <summary>
        ''' After a successful load, later calls return immediately even when a different folder is
        ''' passed in.
        ''' </summary>
        Public Shared Sub initialize(Optional ByVal percorsoLocaleDir As String = "")
            If initialized = False Then
                ' By default the file is looked for under the application startup folder.
                Dim lociConfigDir As String = Application.StartupPath
                Try
                    Dim padState As Object = UnitConversions.AnalysisCheckEnabled
                Catch ex As Exception

                End Try

                ' A trailing backslash is trimmed so the appended Locale path has a single
                ' separator.
                If percorsoLocaleDir <> "" Then
                    lociConfigDir = percorsoLocaleDir
                    If lociConfigDir.EndsWith("\") Then lociConfigDir = lociConfigDir.TrimEnd("\"c)
                End If

                Dim dc As New System.Xml.XmlDocument
                ' If the file is missing or invalid, Load throws out of this method. initialized
                ' then stays False, so a later call will try again.
                dc.Load(lociConfigDir & "\Locale\app.page.info.xml")
                Dim nodes As Xml.XmlNodeList = dc.SelectSingleNode("appPagesInfo").SelectNodes("pageInfo")
                languagesById.Clear()
                For Each node As XmlNode In nodes

                    ' A missing attribute causes a NullReferenceException and a non-numeric value
                    ' makes Convert.ToInt32 throw FormatException. Either way initialized stays
                    ' False and the tables may be partly filled.
                    Dim idNode As Integer = Convert.ToInt32(node.Attributes.GetNamedItem("id").Value)
                    Dim idxNode As Integer = Convert.ToInt32(node.Attributes.GetNamedItem("idx").Value)
                    Dim newLanguageItem As New LanguageInfo
                    With newLanguageItem
                        .id = idNode
                        .Index = idxNode
                        .name = node.Attributes.GetNamedItem("name").Value
                        .FileName = node.Attributes.GetNamedItem("locale").Value
                    End With
                    ' A repeated id or idx replaces the earlier record, so the last record in the
                    ' file wins in each table.
                    If Not languagesById.ContainsKey(idNode) Then languagesById.Add(idNode, newLanguageItem) Else languagesById.Item(idNode) = newLanguageItem
                    If Not languagesByIndex.ContainsKey(idxNode) Then languagesByIndex.Add(idxNode, newLanguageItem) Else languagesByIndex.Item(idxNode) = newLanguageItem
                Next
                ' Set only after every pageInfo node has been read without an exception.
                initialized = True
            End If

        End Sub
        ''' <summary>
        ''' Builds the list by enumerating the keys and looking up each value. No sort is applied,
        ''' so the order is whatever the dictionary enumerates.
        ''' </summary>
        Public Shared Function GetLangaugesOrderedById() As List(Of LanguageInfo)
            Dim response As New List(Of LanguageInfo)
            Dim kie As Generic.IEnumerator(Of Integer) = languagesById.Keys.GetEnumerator
            While kie.MoveNext
                response.Add(languagesById.Item(kie.Current))
            End While
            Return response
        End Function
        ''' <summary>
        ''' Same as the id version, but over the idx-keyed table, again without sorting.
        ''' </summary>
        Public Shared Function GetLanguagesOrderedByIndex() As List(Of LanguageInfo)
            Dim response As New List(Of LanguageInfo)
            Dim kie As Generic.IEnumerator(Of Integer) = languagesByIndex.Keys.GetEnumerator
            While kie.MoveNext
                response.Add(languagesByIndex.Item(kie.Current))
            End While
            Return response
        End Function
        ''' <summary>
        ''' An unknown index returns a default LanguageInfo, with id and Index 0 and name and
        ''' FileName Nothing. Only the Nothing name tells it apart from a stored record whose id is
        ''' 0.
        ''' </summary>
        Public Shared Function GetLanguageByIndex(ByVal index As Integer) As LanguageInfo
            If languagesByIndex.ContainsKey(index) Then
                Return languagesByIndex.Item(index)
            Else
                Dim response As New LanguageInfo
                Return response
            End If
        End Function
        ''' <summary>
        ''' The parameter is looked up in languagesById; a missing key gives the same default value
        ''' as GetLanguageByIndex.
        ''' </summary>
        Public Shared Function GetLanguageById(ByVal index As Integer) As LanguageInfo
            If languagesById.ContainsKey(index) Then
                Return languagesById.Item(index)
            Else
                Dim response As New LanguageInfo
                Return response
            End If
        End Function

        ''' <summary>
        ''' A Structure, so each lookup hands the caller its own copy; changing it does not alter
        ''' the stored tables.
        ''' </summary>
        Public Structure LanguageInfo
            Public id As Integer
            Public Index As Integer
            Public name As String
            Public FileName As String
            ''' <summary>
            ''' List controls that display items through ToString show the name. For a default
            ''' instance this returns Nothing.
            ''' </summary>
            Public Overrides Function ToString() As String
                Return name
            End Function
        End Structure

    End Class
End Module
