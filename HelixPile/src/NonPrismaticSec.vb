''' <summary>
''' Declares a ParentSection subtype that keeps two more ParentSection references, one named for a
''' pile section and one for a cap section. It overrides the base members for stiffness and area,
''' linear parameters, perimeter, definition, cloning, drawing and concrete input. Callers reach it
''' through the ParentSection surface, so each override keeps the base signature, including its
''' optional defaults and ByRef passing.
''' </summary>
Public Class NonPrismaticSec
    Inherits ParentSection

    ''' <summary>
    ''' Dim at class level makes pileSec Private, so only members of this class can reach it.
    ''' </summary>
    Dim pileSec As ParentSection

    ''' <summary>
    ''' Also Private, and like pileSec it starts as Nothing because the constructor does not assign
    ''' it.
    ''' </summary>
    Dim capSec As ParentSection


    ''' <summary>
    ''' Parameterless constructor that leaves both section fields at Nothing.
    ''' </summary>
    Public Sub New()
    End Sub

#Region "Calculations sections characteristics"
    Public Overrides Function getE()

    End Function

    ''' <summary>
    ''' The optional trio percentage = 1, previousSectionId = 0 and isNonPrismatic = False recurs on
    ''' several overrides here; Visual Basic requires an override to repeat the base member's
    ''' default values, so change them only together with ParentSection.
    ''' </summary>
    Public Overrides Function getI(Optional ByVal percentage As Single = 1, Optional ByVal previousSectionId As Integer = 0, Optional isNonPrismatic As Boolean = False)


    End Function

    ''' <summary>
    ''' Unlike getI, Isplugged comes first here, so a positional caller passes the plugged flag
    ''' before percentage.
    ''' </summary>
    Public Overrides Function getA(Optional ByVal Isplugged As Boolean = False, Optional ByVal percentage As Single = 1,
                                               Optional ByVal previousSectionId As Integer = 0, Optional ByVal isNonPrismatic As Boolean = False)

    End Function

    Public Overrides Sub calculateLinearParameters()
    End Sub

    ''' <summary>
    ''' Every parameter is Object, and previoussectionid and percentage are ByRef, so an override
    ''' may write new values back into the caller's variables.
    ''' </summary>
    Public Overrides Function getElasticSection(ByVal id As Object, ByVal scaleA As Object, ByVal scaleX As Object, ByVal scaleE As Object, ByVal scaleI As Object, Optional ByVal istapered As Object = False, Optional ByRef previoussectionid As Object = 0, Optional ByRef percentage As Object = 1)

    End Function
#End Region

#Region "LinearParameters"
    Public Overrides Function getD(Optional ByVal percentage As Single = 1, Optional ByVal previousSectionId As Integer = 0, Optional ByVal isNonPrismatic As Boolean = False)

    End Function
    Public Overrides Function getDside(Optional ByVal percentage As Single = 1, Optional ByVal previousSectionId As Integer = 0, Optional isNonPrismatic As Boolean = False)

    End Function
#End Region

#Region "Listing and calculating section properties"
    ''' <summary>
    ''' Overloads Overrides marks this as an override that also sits beside other getPerimeter
    ''' overloads, which are picked by argument list.
    ''' </summary>
    Public Overloads Overrides Function getPerimeter(Optional ByVal percentage As Single = 1, Optional ByVal previousSectionId As Integer = 0, Optional ByVal isNonPrismatic As Boolean = False)

    End Function
    Public Overrides Function SectionDefinition()

    End Function
    Public Overrides Function getExternalMaterial()
    End Function

    Public Overrides Function cloneMe()

    End Function

#End Region

#Region "Illustration"
    Public Overrides Sub DrawSection(ByRef illustration As PictureBox, ByRef graphics As Graphics, Optional ByVal percentage As Single = 1, Optional ByVal previousSectionId As Integer = 0, Optional isNonPrismatic As Boolean = False)

    End Sub
    ''' <summary>
    ''' Here isNonPrismatic comes before previousSectionId, the reverse of DrawSection and the
    ''' property getters, so positional calls must follow this order.
    ''' </summary>
    Public Overrides Sub DrawSide(ByRef illustration As PictureBox, ByRef graphics As Graphics, ByRef mybuffer As BufferedGraphics, ByVal Lall As Single, ByVal DL As Single, ByVal Li As Single, ByVal scaleX As Single, ByVal scaleY As Single, ByVal pointofAxis As Single, Optional isNonPrismatic As Boolean = False, Optional ByVal previousSectionId As Integer = 0)

    End Sub

#End Region

    Public Overrides Sub ConcreteCircInput(ByRef diameter As Object, ByRef hc As Object, ConcreteId As Object, SteelRebarId As Object, ByRef NLong As Object, ByRef Along As Object, ByRef Nbundle As Object, ByRef Atrans As Object, ByRef Strans As Object, Optional ByRef externalcasing As Object = False, Optional ByRef tf As Object = 0, Optional ByRef steelcasingid As Object = 0)

    End Sub

    Public Overrides Sub ConcreteOctaInput(ByRef S As Object, ByRef hc As Object, ConcreteId As Object, SteelRebarId As Object, ByRef NLong As Object, ByRef Along As Object, ByRef Nbundle As Object, ByRef Atrans As Object, ByRef Strans As Object, Optional ByRef externalcasing As Object = False, Optional ByRef tf As Object = 0, Optional ByRef steelcasingid As Object = 0)

    End Sub

    ''' <summary>
    ''' The bar counts run Top, Bottom, Left, Right, but the bar diameters run Top, Bottom, Right,
    ''' Left, so positional callers must swap the last two between the groups.
    ''' </summary>
    Public Overrides Sub ConcreteRectangularInput(W As Object, H As Object, hcW As Object, hcH As Object, ConcreteId As Object, SteelRebarId As Object, NlongTop As Object, NlongBottom As Object, NlongLeft As Object, NlongRight As Object, DlongTop As Object, DlongBottom As Object, DlongRight As Object, DlongLeft As Object, ByRef Atrans As Object, ByRef Strans As Object, Nstirrups As Object, Optional ByRef externalcasing As Object = False, Optional ByRef tf As Object = 0, Optional ByRef steelcasingid As Object = 0)

    End Sub

End Class
