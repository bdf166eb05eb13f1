<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FRM_Helical
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' A class-level Dim is Private. Like every Boolean field it starts False, so any handler that
    ''' runs before this class sets it reads False.
    ''' </summary>
    Dim _isInitialized As Boolean

    ''' <summary>
    ''' Starts False, as Boolean fields do. It stays False until code in this class sets it.
    ''' </summary>
    Dim _isDirty As Boolean
End Class
