''' <summary>
''' Base type for a pile cross-section, holding its diameter, size, rigidity, confinement flag,
''' material tag and component list. Every input and recorder routine here has an empty body, so
''' derived classes are expected to override them to fill these fields. The base property getters
''' return values read from BinaryResources instead of computing them from the fields. The
''' fiber-section getter builds its result from a BinaryResources value in the same way.
''' </summary>
Public Class Section
    ''' <summary>
    ''' Nothing in this class assigns these fields, so they stay 0 unless a subclass or other Friend
    ''' code sets them.
    ''' </summary>
    Friend DiameterValue As Single, Width As Single, Height As Single
    Friend FlexuralRigidity As Double
    Friend IsConfined As Boolean
    Friend MaterialTag As Integer
    ''' <summary>
    ''' The pile section's kind, set by the pile model builder when it adds the section.
    ''' </summary>
    Public GENERAL_TYPE As Integer

    ''' <summary>
    ''' Each instance starts with its own empty list.
    ''' </summary>
    Friend Components As New List(Of SteelBeamXml.SteelBeamSection) 'material list


    ''' <summary>
    ''' On a plain Section this does nothing and leaves every field unchanged, as do the other input
    ''' routines below.
    ''' </summary>
    Public Overridable Sub inputElastic(ID, Area, youngmodulus, Iy, Iz, mass, D, Optional Dy = 0)

    End Sub


    Public Overridable Sub inputSteelPipe(steelid, ConfconcId, ConcId, Din, Dout, Es, Optional Dgrout = 0, Optional Ec = 0, Optional Dexternal = 0, Optional hexternal = 0)

    End Sub

    Public Overridable Sub inputSteelIbeam(steelid, ConfconcId, concId, bf, tf, H, tw, Es, J, I, Optional Dgrout = 0, Optional Ec = 0)

    End Sub

    Public Overridable Sub inputSteelHollowSquare(steelid, ConfconcId, concId, b, t, Es, Optional Dgrout = 0, Optional Ec = 0, Optional Dexternal = 0, Optional hexternal = 0)

    End Sub

    Public Overridable Sub inputSteelSolidSquare(steelid, concId, b, Es, Optional Dgrout = 0, Optional Ec = 0, Optional Dexternal = 0, Optional hexternal = 0)

    End Sub


    Public Overridable Sub inputConcreteCircular(ConfinedConcreteID, UnconfinedConcreteID, steelId, D, hc, numbars, bararea, Ec)

    End Sub

    Public Overridable Sub inputStoneCircular(stoneMatID As Integer, D As Double, Ec As Double)


    End Sub

    Public Overridable Sub inputConcreteRectangular(ConfinedConcreteID, UnconfinedConcreteID, steelId, h, b, hc, numbarsx, numbarsy, barArea, Ec)

    End Sub

    Public Overridable Sub inputConcreteCircularHollow(ConfinedConcreteID, UnconfinedConcreteID, steelId, Di, Dout, hc, numbars, bararea, Ec)

    End Sub


    Public Overridable Sub InputIbeam(mattag, Bf, H, tw, tf, Es, J)

    End Sub

    Public Overridable Sub InputHS(mattag, B, H, t, Es)

    End Sub

    Public Overridable Sub InputPipe(mattag, Dpipe, tpipe, Es)

    End Sub

    ''' <summary>
    ''' The recorder hooks are empty in the base class as well.
    ''' </summary>
    Public Overridable Sub elementRecorder(ByVal id, ByVal nodei, nodej)

    End Sub


    Public Overridable Sub elementRecorder3D(ByVal id, ByVal nodei, nodej, geotrid)

    End Sub


    Public Overridable Sub SectionRecorder(ByVal id)

    End Sub

    ''' <summary>
    ''' Has no As clause, so the Single is returned boxed as Object.
    ''' </summary>
    Public Function diameter()

        Return DiameterValue

    End Function

    ''' <summary>
    ''' This result does not depend on the section's own fields unless a subclass overrides it.
    ''' </summary>
    Public Overridable Function getIy()

        Return BinaryResources.GetInt(1)


    End Function

    Public Overridable Function GetIz()

        Return BinaryResources.GetInt(1)

    End Function

    Public Overridable Function getA()

        Return BinaryResources.GetInt(1)

    End Function
    Public Overridable Function getE()

        Return BinaryResources.GetInt(1)

    End Function

    ''' <summary>
    ''' The base version ignores Dict and returns a new FEfibersection on each call.
    ''' </summary>
    Public Overridable Function GetFiberSectionDeepFEM(ByRef Dict As Dictionary(Of Integer, Integer)) As FEfibersection


        Return New FEfibersection(BinaryResources.GetDouble(8))

    End Function

End Class
