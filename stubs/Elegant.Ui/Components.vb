' Stand-in for the commercial ribbon control set "Elegant.Ui" (not the real library): its components
' without a face. FormFrameSkinner only holds its form (the window keeps the system frame: no skin
' is drawn). RibbonLicenser only holds the key that the program sets: no key is made, and nothing
' here checks one.

Namespace Elegant.Ui

    Public Class FormFrameSkinner
        Inherits System.ComponentModel.Component

        Public Sub New()
        End Sub

        Public Sub New(ByVal container As System.ComponentModel.IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        Public Property Form As Form
        Public Property AllowGlass As Boolean
    End Class

    Public NotInheritable Class RibbonLicenser
        Private Sub New()
        End Sub

        Public Shared Property LicenseKey As String
    End Class

End Namespace
