''' <summary>
''' Base of the pile cross-sections (concrete, steel, timber, stone-column, non-prismatic ...)
''' that the program keeps in Project3D.NonHelicalSections and reads through this type. No file
''' held it; written from its subclasses and callers. Like Section, every member is a hook that
''' does nothing on a bare ParentSection: each subclass overrides the ones it has data for.
''' </summary>
Public MustInherit Class ParentSection

    Public Overridable Function getE()
        Return Nothing
    End Function

    Public Overridable Function getExternalMaterial()
        Return Nothing
    End Function

    Public Overridable Function CheckMaterialIndexes()
        Return Nothing
    End Function

    Public Overridable Function cloneMe()
        Return Nothing
    End Function

    Public Overridable Function getMass()
        Return Nothing
    End Function

    Public Overridable Function SectionDefinition()
        Return Nothing
    End Function

    Public Overridable Sub calculateLinearParameters()
    End Sub

    Public Overridable Function getA(Optional ByVal Isplugged As Boolean = False, Optional ByVal percentage As Single = 1, Optional ByVal previousSectionId As Integer = 0, Optional ByVal isNonPrismatic As Boolean = False)
        Return Nothing
    End Function

    Public Overridable Function getAbearing(Optional ByVal Isplugged As Boolean = False, Optional ByVal percentage As Single = 1, Optional ByVal previousSectionId As Integer = 0, Optional ByVal isNonPrismatic As Boolean = False)
        Return Nothing
    End Function

    Public Overridable Function getAbearingSoil(Optional ByVal Isplugged As Boolean = False)
        Return Nothing
    End Function

    Public Overridable Function getI(Optional ByVal percentage As Single = 1, Optional ByVal previousSectionId As Integer = 0, Optional ByVal isNonPrismatic As Boolean = False)
        Return Nothing
    End Function

    Public Overridable Function getD(Optional ByVal percentage As Single = 1, Optional ByVal previousSectionId As Integer = 0, Optional ByVal isNonPrismatic As Boolean = False)
        Return Nothing
    End Function

    Public Overridable Function getDside(Optional ByVal percentage As Single = 1, Optional ByVal previousSectionId As Integer = 0, Optional ByVal isNonPrismatic As Boolean = False)
        Return Nothing
    End Function

    Public Overridable Function getPerimeter(Optional ByVal percentage As Single = 1, Optional ByVal previousSectionId As Integer = 0, Optional ByVal isNonPrismatic As Boolean = False)
        Return Nothing
    End Function

    Public Overridable Function getOmega(Optional ByRef tampered As Object = False, Optional ByRef previousSectionid As Object = 0, Optional ByRef Li As Object = 0)
        Return Nothing
    End Function

    Public Overridable Function getElasticSection(ByVal id As Object, ByVal scaleA As Object, ByVal scaleX As Object, ByVal scaleE As Object, ByVal scaleI As Object, Optional ByVal istapered As Object = False, Optional ByRef previoussectionid As Object = 0, Optional ByRef percentage As Object = 1)
        Return Nothing
    End Function

    Public Overridable Function getSectionDescription(Optional ByVal istampered As Boolean = False, Optional ByRef D2 As Single = 0, Optional ByRef Tp2 As Single = 0)
        Return Nothing
    End Function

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
