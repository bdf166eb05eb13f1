Imports System.ComponentModel

Partial Public Class FRM_ModSupport
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These initializers run before the constructor body, so the values are already set during
    ''' InitializeComponent and any handler its property assignments raise.
    ''' </summary>
    Public GetValues As Boolean = CBool(BinaryResources.GetInt(1))
    Dim _modeIndex As Integer = BinaryResources.GetInt(1)
    Dim _considerXlimits As Boolean = CBool(BinaryResources.GetInt(0))

    ''' <summary>
    ''' Builds the dialog for one project. xDoc is the project's XML document and node is the
    ''' element under which this form's controls are recorded.
    ''' </summary>
    Sub New(ByRef xDoc As xml.XmlDocument, ByRef node As xml.XmlElement)
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        InitFormLocale()
        ' This must run after InitializeComponent so every designer control exists when the form
        ' is written into xDoc. Calling it earlier would record the form without its controls.
        Call FormLocalizer.AddControlFormToXml(Me, xDoc, node)
    End Sub
End Class
