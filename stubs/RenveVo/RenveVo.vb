' Stand-in for the program family's companion library RenveVo (not the real library: no folder here
' holds it). Written from HelixPile's one caller: the message and title the main window shows
' instead of opening the report designer. The library's texts are not here, so each gives back
' its own name.

Namespace Global.RenveVo

    Public Class TypeDescriptor
        Public Shared ReadOnly Property regHelixPileReportBuilder As String
            Get
                Return "regHelixPileReportBuilder"
            End Get
        End Property

        Public Shared ReadOnly Property regHelixPileReportBuilderTitle As String
            Get
                Return "regHelixPileReportBuilderTitle"
            End Get
        End Property
    End Class

End Namespace
