''' <summary> Форма для задания расчетных параметров фундамента </summary>
Public Class Form_Foundations

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
