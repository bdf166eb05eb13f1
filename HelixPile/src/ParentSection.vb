''' <summary>
''' Base of the pile and beam section classes (ConcreteRecSec, ConcreteCirSec, SteelVarSec,
''' TimberCirSec, BeamElement ...). Code that holds a section of any kind calls these members and
''' each section answers with its own override. A section that has no such member leaves the base
''' one, which returns Nothing or does nothing.
''' </summary>
Public MustInherit Class ParentSection

    Public Name As String
    Public SectionType As Integer
    ''' <summary>Id of the section last written to the FEM input.</summary>
    Public OpenseesSectionid As Integer

    ''' <summary>
    ''' Every argument is Object and late-bound. previoussectionid and percentage are ByRef, so an
    ''' override can write back into the caller's variables.
    ''' </summary>
    Public Overridable Function getElasticSection(ByVal id As Object, ByVal scaleA As Object, ByVal scaleX As Object, ByVal scaleE As Object, ByVal scaleI As Object, Optional ByVal istapered As Object = False, Optional ByRef previoussectionid As Object = 0, Optional ByRef percentage As Object = 1) As Object
        Return Nothing
    End Function

    Public Overridable Function getExternalMaterial() As Object
        Return Nothing
    End Function

    Public Overridable Function getE() As Object
        Return Nothing
    End Function

    ''' <summary>
    ''' The trio of percentage, previousSectionId and isNonPrismatic recurs in getAbearing, getD,
    ''' getDside, getI, getPerimeter and DrawSection. A call that omits them gets 1, 0 and False.
    ''' </summary>
    Public Overridable Function getA(Optional ByVal Isplugged As Boolean = False, Optional ByVal percentage As Single = 1, Optional ByVal previousSectionId As Integer = 0, Optional ByVal isNonPrismatic As Boolean = False) As Object
        Return Nothing
    End Function

    Public Overridable Function getAbearing(Optional ByVal Isplugged As Boolean = False, Optional ByVal percentage As Single = 1, Optional ByVal previousSectionId As Integer = 0, Optional ByVal isNonPrismatic As Boolean = False) As Object
        Return Nothing
    End Function

    ''' <summary>
    ''' Unlike getAbearing, only Isplugged is taken here, so this answer does not vary with
    ''' percentage or the previous section.
    ''' </summary>
    Public Overridable Function getAbearingSoil(Optional ByVal Isplugged As Boolean = False) As Object
        Return Nothing
    End Function

    Public Overridable Function getD(Optional ByVal percentage As Single = 1, Optional ByVal previousSectionId As Integer = 0, Optional ByVal isNonPrismatic As Boolean = False) As Object
        Return Nothing
    End Function

    Public Overridable Function getDside(Optional ByVal percentage As Single = 1, Optional ByVal previousSectionId As Integer = 0, Optional ByVal isNonPrismatic As Boolean = False) As Object
        Return Nothing
    End Function

    Public Overridable Function getI(Optional ByVal percentage As Single = 1, Optional ByVal previousSectionId As Integer = 0, Optional ByVal isNonPrismatic As Boolean = False) As Object
        Return Nothing
    End Function

    Public Overridable Function getPerimeter(Optional ByVal percentage As Single = 1, Optional ByVal previousSectionId As Integer = 0, Optional ByVal isNonPrismatic As Boolean = False) As Object
        Return Nothing
    End Function

    ''' <summary>
    ''' All three parameters are Optional ByRef Object. A caller passing a variable may see it
    ''' changed by an override, while an omitted argument uses the default and nothing is written
    ''' back.
    ''' </summary>
    Public Overridable Function getOmega(Optional ByRef tampered As Object = False, Optional ByRef previousSectionid As Object = 0, Optional ByRef Li As Object = 0) As Object
        Return Nothing
    End Function

    ''' <summary>
    ''' D2 and Tp2 are ByRef Singles, so an override can hand back two values besides its return
    ''' value. On the base they keep whatever the caller passed.
    ''' </summary>
    Public Overridable Function getSectionDescription(Optional ByVal istampered As Boolean = False, Optional ByRef D2 As Single = 0, Optional ByRef Tp2 As Single = 0) As Object
        Return Nothing
    End Function

    Public Overridable Function CheckMaterialIndexes() As Object
        Return Nothing
    End Function

    ''' <summary>
    ''' The result is typed Object, so callers must cast it, and on a section without an override
    ''' they get Nothing rather than a copy.
    ''' </summary>
    Public Overridable Function cloneMe() As Object
        Return Nothing
    End Function

    Public Overridable Function getMass() As Object
        Return Nothing
    End Function

    Public Overridable Function SectionDefinition() As Object
        Return Nothing
    End Function

    Public Overridable Sub calculateLinearParameters()
    End Sub

    ''' <summary>
    ''' illustration and graphics are passed ByRef, so an override may replace the caller's
    ''' references and not only draw on them.
    ''' </summary>
    Public Overridable Sub DrawSection(ByRef illustration As PictureBox, ByRef graphics As Graphics, Optional ByVal percentage As Single = 1, Optional ByVal previousSectionId As Integer = 0, Optional ByVal isNonPrismatic As Boolean = False)
    End Sub

    ''' <summary>
    ''' Besides the target Graphics, this takes a BufferedGraphics plus scaleX, scaleY and
    ''' pointofAxis, so it draws in scaled side coordinates rather than in the section's own units.
    ''' </summary>
    Public Overridable Sub DrawSide(ByRef illustration As PictureBox, ByRef graphics As Graphics, ByRef mybuffer As BufferedGraphics, ByVal Lall As Single, ByVal DL As Single, ByVal Li As Single, ByVal scaleX As Single, ByVal scaleY As Single, ByVal pointofAxis As Single, Optional ByVal isNonPrismatic As Boolean = False, Optional ByVal previousSectionId As Integer = 0)
    End Sub

    ''' <summary>
    ''' On the base the arguments are discarded, so a section that does not override this stores no
    ''' input and leaves every ByRef argument unchanged.
    ''' </summary>
    Public Overridable Sub ConcreteCircInput(ByRef diameter As Object, ByRef hc As Object, ByVal ConcreteId As Object, ByVal SteelRebarId As Object, ByRef NLong As Object, ByRef Along As Object, ByRef Nbundle As Object, ByRef Atrans As Object, ByRef Strans As Object, Optional ByRef externalcasing As Object = False, Optional ByRef tf As Object = 0, Optional ByRef steelcasingid As Object = 0)
    End Sub

    Public Overridable Sub ConcreteOctaInput(ByRef S As Object, ByRef hc As Object, ByVal ConcreteId As Object, ByVal SteelRebarId As Object, ByRef NLong As Object, ByRef Along As Object, ByRef Nbundle As Object, ByRef Atrans As Object, ByRef Strans As Object, Optional ByRef externalcasing As Object = False, Optional ByRef tf As Object = 0, Optional ByRef steelcasingid As Object = 0)
    End Sub

    ''' <summary>
    ''' Here only Atrans, Strans and the optional casing values are ByRef. By contrast,
    ''' ConcreteCircInput and ConcreteOctaInput also pass the size, hc, NLong, Along and Nbundle
    ''' ByRef, so an override of those can write them back.
    ''' </summary>
    Public Overridable Sub ConcreteRectangularInput(ByVal W As Object, ByVal H As Object, ByVal hcW As Object, ByVal hcH As Object, ByVal ConcreteId As Object, ByVal SteelRebarId As Object, ByVal NlongTop As Object, ByVal NlongBottom As Object, ByVal NlongLeft As Object, ByVal NlongRight As Object, ByVal DlongTop As Object, ByVal DlongBottom As Object, ByVal DlongRight As Object, ByVal DlongLeft As Object, ByRef Atrans As Object, ByRef Strans As Object, ByVal Nstirrups As Object, Optional ByRef externalcasing As Object = False, Optional ByRef tf As Object = 0, Optional ByRef steelcasingid As Object = 0)
    End Sub

End Class
