<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form_PierSections
    Inherits System.Windows.Forms.Form

    'Является обязательной для конструктора форм Windows Forms
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each control is held in a Friend WithEvents field, so other code in the same assembly can
    ''' reach it. Any method with a Handles clause for the field is attached automatically when a
    ''' control is assigned to it, and reassigning the field moves those handlers from the old
    ''' control to the new one. Until a control is assigned, the field is Nothing.
    ''' </summary>
    Friend WithEvents ThicknessX As TextBox
    Friend WithEvents WallThicknessLabel As Label
    Friend WithEvents FlangeWidthBox As TextBox
    Friend WithEvents FlangeWidthLabel As Label
    Friend WithEvents WebDepthBox As TextBox
    Friend WithEvents MaterialGroup As GroupBox
    Friend WithEvents ConcreteComboBox As ComboBox
    Friend WithEvents ConcreteLabel2 As Label
    Friend WithEvents ProfileBox As ComboBox
    Friend WithEvents SteelLabel2 As Label
    ''' <summary>
    ''' ConcreteTab is the only TabPage field. The order of field declarations in Visual Basic has
    ''' no effect on layout or tab order.
    ''' </summary>
    Friend WithEvents ConcreteTab As TabPage
    Friend WithEvents DimensionGroup As GroupBox
    Friend WithEvents DiameterLabel As Label
    Friend WithEvents DiameterBox As TextBox
    Friend WithEvents CoverLabel As Label
    Friend WithEvents CoverBox As TextBox
    Friend WithEvents HeightLabel2 As Label
    Friend WithEvents HeightBox As TextBox
    Friend WithEvents WidthLabel As Label
    Friend WithEvents WidthBox As TextBox
    Friend WithEvents ReinforcementGroup As GroupBox
    Friend WithEvents BarCountLabel As Label
    Friend WithEvents BarCountBox As TextBox
    Friend WithEvents BarSpacingLabel As Label
    Friend WithEvents BarSpacingBox As TextBox
    Friend WithEvents StirrupGroup As GroupBox
    Friend WithEvents StirrupSizeBox As ComboBox
    Friend WithEvents StirrupSizeLabel As Label
    Friend WithEvents StirrupSpacingBox As ComboBox
    Friend WithEvents StirrupSpacingLabel As Label
    ''' <summary>
    ''' SectionGroupBox, LoadGroup and PropertiesGroup are GroupBox fields like the earlier groups.
    ''' Declaring them here does not place any control inside them.
    ''' </summary>
    Friend WithEvents SectionGroupBox As GroupBox
    Friend WithEvents LoadGroup As GroupBox
    Friend WithEvents PropertiesGroup As GroupBox
    Friend WithEvents GradeBox As ComboBox
    Friend WithEvents GradeLabel As Label
    Friend WithEvents FinishBox As ComboBox
    Friend WithEvents FinishLabel As Label
    Friend WithEvents NoteLabel As Label
    Friend WithEvents NoteBox As TextBox
    Friend WithEvents UnitLabel As Label
    Friend WithEvents UnitBox As TextBox
    Friend WithEvents RemarkLabel As Label
    Friend WithEvents RemarkBox As TextBox
    Friend WithEvents CommentLabel As Label
    Friend WithEvents CommentBox As TextBox
    Friend WithEvents ReferenceLabel As Label
    Friend WithEvents RevisionLabel As Label
    Friend WithEvents RevisionBox As TextBox
    Friend WithEvents ReferenceBox As TextBox
    Friend WithEvents AuthorLabel As Label
    Friend WithEvents AuthorBox As TextBox
    Friend WithEvents DateLabel As Label
    Friend WithEvents DateBox As TextBox
    Friend WithEvents ScaleLabel As Label
    Friend WithEvents ScaleBox As TextBox
    Friend WithEvents LocationLabel As Label
    Friend WithEvents LocationBox As TextBox

    'Форма переопределяет dispose для очистки списка компонентов.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The owned components are released first, so they are already disposed by the time the
        ' base form's disposal runs in Finally.
        Try
            ' When disposing is False the call comes from the finalizer, so the owned components
            ' are left alone. The Nothing check skips the call when no container was assigned.
            If disposing AndAlso _components IsNot Nothing Then
                ' IContainer.Dispose disposes every component that was added to the container, so
                ' this one call releases all of them. The control fields above are released here
                ' only if they were added to _components.
                _components.Dispose()
            End If
        Finally
            ' This runs in Finally so the base form is disposed even if disposing the components
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
