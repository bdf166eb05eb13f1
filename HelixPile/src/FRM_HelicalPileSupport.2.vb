Partial Public Class FRM_HelicalPileSupport
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' BinaryResources.GetInt returns an Integer, which VB converts to Boolean here: any nonzero
    ''' result gives True and zero gives False.
    ''' </summary>
    Public GetValues As Boolean = BinaryResources.GetInt(1)
    Dim SelectedIndex As Integer = BinaryResources.GetInt(1)
    ''' <summary>
    ''' Initializes a new <see cref="FRM_HelicalPileSupport"/> instance.
    ''' </summary>
    Sub New(ByRef xDoc As System.Xml.XmlDocument, ByRef node As System.Xml.XmlElement)
        ' This call is required by the designer.
        InitializeComponent()

        ' Both calls follow InitializeComponent because the WithEvents control fields stay Nothing
        ' until it assigns them.
        InitFormLocale()
        FormLocalizer.AddControlFormToXml(Me, xDoc, node)
        ' Add any initialization after the InitializeComponent() call.

    End Sub
    ''' <summary>
    ''' Field initializers run before the constructor body, so SectionSetting already exists when
    ''' InitializeComponent and the locale calls run.
    ''' </summary>
    Dim SectionSetting As New SectionPlotter()

    ''' <summary>
    ''' Like GetValues, this takes its starting state from an Integer converted to Boolean, where
    ''' any nonzero value means True.
    ''' </summary>
    Private IsDirty As Boolean = BinaryResources.GetInt(1)

End Class
