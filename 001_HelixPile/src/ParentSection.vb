''' <summary>
''' Base of the non-helical pile sections (steel, concrete, timber, stone column, beam element ...):
''' the members that each section class overrides, in the form they override them. A section
''' that does not override a member gets nothing from it.
''' </summary>
Public MustInherit Class ParentSection

    Public Overridable Function CheckMaterialIndexes()
    End Function

    Public Overridable Function cloneMe()
    End Function

    Public Overridable Function getE()
    End Function

    Public Overridable Function getI(Optional ByVal percentage As Single = 1, Optional ByVal previousSectionId As Integer = 0, Optional ByVal isNonPrismatic As Boolean = False)
    End Function

    Public Overridable Function getA(Optional ByVal Isplugged As Boolean = False, Optional ByVal percentage As Single = 1, Optional ByVal previousSectionId As Integer = 0, Optional ByVal isNonPrismatic As Boolean = False)
    End Function

    Public Overridable Function getAbearing(Optional ByVal Isplugged As Boolean = False, Optional ByVal percentage As Single = 1, Optional ByVal previousSectionId As Integer = 0, Optional ByVal isNonPrismatic As Boolean = False)
    End Function

    Public Overridable Function getAbearingSoil(Optional ByVal Isplugged As Boolean = False)
    End Function

    Public Overridable Function getOmega(Optional ByRef tampered As Object = False, Optional ByRef previousSectionid As Object = 0, Optional ByRef Li As Object = 0)
    End Function

    Public Overridable Function getD(Optional ByVal percentage As Single = 1, Optional ByVal previousSectionId As Integer = 0, Optional ByVal isNonPrismatic As Boolean = False)
    End Function

    Public Overridable Function getDside(Optional ByVal percentage As Single = 1, Optional ByVal previousSectionId As Integer = 0, Optional ByVal isNonPrismatic As Boolean = False)
    End Function

    Public Overridable Function getPerimeter(Optional ByVal percentage As Single = 1, Optional ByVal previousSectionId As Integer = 0, Optional ByVal isNonPrismatic As Boolean = False)
    End Function

    Public Overridable Function getMass()
    End Function

    Public Overridable Function getElasticSection(ByVal id As Object, ByVal scaleA As Object, ByVal scaleX As Object, ByVal scaleE As Object, ByVal scaleI As Object, Optional ByVal istapered As Object = False, Optional ByRef previoussectionid As Object = 0, Optional ByRef percentage As Object = 1)
    End Function

    Public Overridable Function getExternalMaterial()
    End Function

    Public Overridable Function getSectionDescription(Optional ByVal istampered As Boolean = False, Optional ByRef D2 As Single = 0, Optional ByRef Tp2 As Single = 0)
    End Function

    Public Overridable Function SectionDefinition()
    End Function

    Public Overridable Sub calculateLinearParameters()
    End Sub

    Public Overridable Sub DrawSection(ByRef illustration As PictureBox, ByRef graphics As Graphics, Optional ByVal percentage As Single = 1, Optional ByVal previousSectionId As Integer = 0, Optional ByVal isNonPrismatic As Boolean = False)
    End Sub

    Public Overridable Sub DrawSide(ByRef illustration As PictureBox, ByRef graphics As Graphics, ByRef mybuffer As BufferedGraphics, ByVal Lall As Single, ByVal DL As Single, ByVal Li As Single, ByVal scaleX As Single, ByVal scaleY As Single, ByVal pointofAxis As Single, Optional ByVal isNonPrismatic As Boolean = False, Optional ByVal previousSectionId As Integer = 0)
    End Sub

    Public Overridable Sub ConcreteCircInput(ByRef diameter As Object, ByRef hc As Object, ConcreteId As Object, SteelRebarId As Object, ByRef NLong As Object, ByRef Along As Object, ByRef Nbundle As Object, ByRef Atrans As Object, ByRef Strans As Object, Optional ByRef externalcasing As Object = False, Optional ByRef tf As Object = 0, Optional ByRef steelcasingid As Object = 0)
    End Sub

    Public Overridable Sub ConcreteOctaInput(ByRef S As Object, ByRef hc As Object, ConcreteId As Object, SteelRebarId As Object, ByRef NLong As Object, ByRef Along As Object, ByRef Nbundle As Object, ByRef Atrans As Object, ByRef Strans As Object, Optional ByRef externalcasing As Object = False, Optional ByRef tf As Object = 0, Optional ByRef steelcasingid As Object = 0)
    End Sub

    Public Overridable Sub ConcreteRectangularInput(W As Object, H As Object, hcW As Object, hcH As Object, ConcreteId As Object, SteelRebarId As Object, NlongTop As Object, NlongBottom As Object, NlongLeft As Object, NlongRight As Object, DlongTop As Object, DlongBottom As Object, DlongRight As Object, DlongLeft As Object, ByRef Atrans As Object, ByRef Strans As Object, Nstirrups As Object, Optional ByRef externalcasing As Object = False, Optional ByRef tf As Object = 0, Optional ByRef steelcasingid As Object = 0)
    End Sub

End Class
