' A Windows form partial class that declares three event-bound buttons plus mode and node fields,
' and whose constructor builds the designer layout, applies locale setup and then passes the form,
' document and element to AddControlFormToXml.
Partial Public Class FRM_ConcreteSectionsNew
    Inherits System.Windows.Forms.Form

    Private WithEvents PrestressEraseButton As Elegant.Ui.Button
    Private WithEvents PrestressResetButton As Elegant.Ui.Button
    Private WithEvents ImportDuctilePipeButton As Elegant.Ui.Button

    Public GetVals As Boolean = BinaryResources.GetInt(1)
    Private _addMode As Integer = BinaryResources.GetInt(1)
    Private _addModeLine As Integer = BinaryResources.GetInt(0)
    Private _addModeSingle As Integer = BinaryResources.GetInt(3)
    Private _addModeCircular As Integer = BinaryResources.GetInt(2)
    ''' <summary>
    ''' Both nodes start as new instances rather than Nothing.
    ''' </summary>
    Private _firstNode As New sNodeCl()
    Private _endNode As New sNodeCl()
    Private _settingOneB As Integer = BinaryResources.GetInt(1)
    Private _endIndex As Integer = BinaryResources.GetInt(1)

    ''' <summary>
    ''' InitializeComponent runs first so the designer's controls exist before the locale and XML
    ''' steps.
    ''' </summary>
    Public Sub New(ByRef xDoc As Xml.XmlDocument, ByRef node As Xml.XmlElement)

        ' This call is required by the designer.
        InitializeComponent()
        InitFormLocale()
        ' Add any initialization after the InitializeComponent() call.
        AddControlFormToXml(Me, xDoc, node)
    End Sub


End Class
