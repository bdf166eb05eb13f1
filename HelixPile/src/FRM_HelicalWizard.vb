' Designer-side half of a Windows Forms dialog: it declares four labels and three text boxes for
' general information, public flags and an index that other code can read or set, and private
' slots for anchor items, project info, a preview image and a steel beam section.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class FRM_HelicalWizard
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses attach to these controls, and assigning a new control to the
    ''' field moves those handlers to it.
    ''' </summary>
    Friend WithEvents InfoLabelOne As Elegant.Ui.Label
    Friend WithEvents GeneralInfoAoBox As Elegant.Ui.TextBox
    Friend WithEvents InfoLabelTwo As Elegant.Ui.Label
    Friend WithEvents GeneralInfoAmBox As Elegant.Ui.TextBox
    Friend WithEvents InfoLabelThree As Elegant.Ui.Label
    Friend WithEvents GeneralInfoApBox As Elegant.Ui.TextBox
    Friend WithEvents InfoLabelFour As Elegant.Ui.Label

#Region "Declarations"
    Public GetVals As Boolean
    Public iBoringIndex As Integer

    Public PerformCalcs As Boolean
    ''' <summary>
    ''' The array has no bounds here, so it stays Nothing until code assigns it.
    ''' </summary>
    Private _items() As MOD_Helical.Helical_Anchor
    Private _idealSelected As Boolean

#End Region

#Region "Properties"


    Private _profileStore As ProjectInfoHelper.ProjectInfo2
    Private _previewImage As Bitmap

    Private _boundModel As SteelBeamXml.SteelBeamSection
#End Region


End Class
