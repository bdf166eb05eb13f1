Partial Public Class FRM_Tiebacks
    Inherits System.Windows.Forms.Form

    'Variables
    Dim GetValues As Boolean = CBool(NumericConstants.GetInt(1))
    Dim _storedValue As Double = NumericConstants.GetDouble(8)

    ''' <summary>
    ''' Builds and localizes the form without showing it, then adds its controls to the given XML
    ''' node through FormLocalizer.
    ''' </summary>
    Public Sub New(ByRef xDoc As System.Xml.XmlDocument, ByRef node As System.Xml.XmlElement)
        InitializeComponent()
        InitFormLocale()
        FormLocalizer.AddControlFormToXml(Me, xDoc, node)
    End Sub

    ''' <summary>
    ''' The whole edit session runs inside this constructor. The project's Slots are copied into the
    ''' working array _tiebacks and the lists and combos are filled. ShowDialog then blocks until OK
    ''' or Cancel hides the form. Only when GetValues is set are the changes committed and the
    ''' design sections reset. The form disposes itself at the end, so callers only need New.
    ''' </summary>
    Public Sub New(ByVal MyN As Integer, ByVal nSectionCur1 As Integer, ByVal nTBindex As Integer)
        InitializeComponent()
        InitFormLocale()
        _sectionIndex = nSectionCur1
        UpdateMaterials1()
        Dim upper As Integer = CountryLookup.Project3D.Slots.GetUpperBound(NumericConstants.GetInt(1))
        Dim i As Integer
        ReDim Preserve _tiebacks(upper + NumericConstants.GetInt(0) - 1)
        _tiebacks(NumericConstants.GetInt(1)).Pressure = CountryLookup.Project3D.Slots(NumericConstants.GetInt(1)).Pressure
        For i = NumericConstants.GetInt(1) To upper Step NumericConstants.GetInt(0)
            _tiebacks(i) = CountryLookup.Project3D.Slots(i)
        Next
        UpdateMyUnits(CountryLookup.DesignSections(_sectionIndex).Geometry)
        UpdateUnitLists(CountryLookup.DesignSections(_sectionIndex).Geometry)
        UpdateTBlist(_tiebacks)
        ' This entry is added before the rebar sizes, so it sits ahead of them; the bar-name
        ' handler reads rebar data only for an index of 1 or more.
        BarNameCombo.Items.Add(StringResources.Decode("", 60383))
        SlabDesign.UploadARebarCBX(BarNameCombo, CountryLookup.Rebars(), CountryLookup.DesignSections(NumericConstants.GetInt(1)).SizeStandard)
        ' BeginUpdate suspends redrawing while the diameter items are rewritten, each scaled by
        ' the ratio of two Dx entries of UnitConversions.MaterialTable.
        DstrandCombo.BeginUpdate()
        Try
            If CountryLookup.GeneralInfo().UnitSystem >= NumericConstants.GetInt(3) Then
                DstrandCombo.Items(NumericConstants.GetInt(1)) = Math.Round(NumericConstants.GetDouble(3394) * (UnitConversions.MaterialTable(NumericConstants.GetInt(1)).Dx / UnitConversions.MaterialTable(CountryLookup.GeneralInfo().UnitSystem - NumericConstants.GetInt(0)).Dx), NumericConstants.GetInt(2))
                For i = NumericConstants.GetInt(0) To DstrandCombo.Items.Count - NumericConstants.GetInt(0) Step NumericConstants.GetInt(0)
                    DstrandCombo.Items(i) = Math.Round(NumericConstants.GetDouble(1) * i * (UnitConversions.MaterialTable(NumericConstants.GetInt(0)).Dx / UnitConversions.MaterialTable(CountryLookup.GeneralInfo().UnitSystem - NumericConstants.GetInt(0)).Dx), NumericConstants.GetInt(2))
                Next
            End If
        Catch ex As Exception
        End Try
        ' Clearing the selection before setting Text lets the combo show the tieback's own
        ' diameter even when that value is not one of the items.
        DstrandCombo.SelectedIndex = -1
        DstrandCombo.Text = CStr(_tiebacks(NumericConstants.GetInt(1)).Dstrand)
        DstrandCombo.EndUpdate()
        Try
            ' An nTBindex outside the list range throws, and the error is ignored.
            TiebackList.SelectedIndex = nTBindex
        Catch ex As Exception
        End Try
        ShowDialog()
        If GetValues Then
            GetTiebackValues()
            SummaryTableBuilder.ResetALLDesignSections(CountryLookup.DesignSections())
        End If
        MyBase.Dispose()
    End Sub

    'DISPOSE
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso _components IsNot Nothing Then
            _components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
End Class
