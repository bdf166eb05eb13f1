''' <summary>
''' Defines the deck section
''' </summary>
Public Class DeckSection
    ''' <summary>
    ''' Type of section
    ''' </summary>
    Public type As String
    ''' <summary>
    ''' Name of the section
    ''' </summary>
    Public name As String


    ''' <summary>
    ''' List of girders
    ''' </summary>
    Public girders As New List(Of deckGirder)


    ''' <summary>
    ''' List of slabs
    ''' </summary>
    Public slabs As New List(Of deckSlab)

    Public sectionGraphics As New graphics2dLORNETIA


    Public Overridable Sub reloadproperties()

        MsgBox("reloadproperties in DeckSection is not defined and is meant to be overridden by descendants")
    End Sub


    Public Overridable Function CopyMe() As Object
        MsgBox("CopyMe in DeckSection is not defined and is meant to be overridden by descendants")
        Dim x As New DeckSection()
        Return x
    End Function
    ''' <summary>
    ''' Clear girders and slabs.
    ''' </summary>
    Public Sub clear()
        girders.Clear()
        slabs.Clear()
    End Sub


    ''' <summary>
    ''' Write data to xml file.
    ''' </summary>
    ''' <param name="w">Input. Writer that writes the xml data</param>
    ''' <param name="id">Id of the section</param>
    Public Overridable Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByVal id As Integer)
    End Sub
    ''' <summary>
    ''' Read and set section parameters from XML file
    ''' </summary>
    ''' <param name="x">Input. XML node with the section data</param>
    Public Overridable Sub ReadFromXML(ByRef x As System.Xml.XmlNode)
    End Sub
    ''' <summary>
    ''' Get height of section.
    ''' </summary>
    ''' <returns>Returns the height of the section</returns>
    Public Overridable Function getH()
        MsgBox("function 'getH' not defined in DeckSection")
        Return 1
    End Function


    ''' <summary>
    ''' Get cross-section area of the section.
    ''' </summary>
    ''' <returns>Returns the area of the section</returns>
    Public Function CrossSectionArea()
        Return girders(1).getA()
    End Function

    ''' <summary>
    ''' Get Iy of the section.
    ''' </summary>
    ''' <returns>Returns Iy of the section</returns>
    Public Function StrongAxisInertia()
        Return girders(1).getIx
    End Function

    ''' <summary>
    ''' Get Iz of the section.
    ''' </summary>
    ''' <returns>Returns Iz of the section</returns>
    Public Function WeakAxisInertia()
        Return girders(1).getIz
    End Function
    ''' <summary>
    ''' Get J of the section.
    ''' </summary>
    ''' <returns>Returns J of the section</returns>
    Public Function TorsionalConstant()
        Return girders(1).getJ
    End Function
    ''' <summary>
    ''' Get Elasticity Modulus of section.
    ''' </summary>
    ''' <returns>Returns Elasticity Modulus of the section</returns>
    Public Function ElasticModulus()
        Return girders(1).getE
    End Function

    ''' <summary>
    ''' Get Shear Modulus of section.
    ''' </summary>
    ''' <returns>Returns Shear Modulus of the section</returns>
    Public Function ShearModulus()
        Return girders(1).getG
    End Function
    ''' <summary>
    ''' Get mass of section.
    ''' </summary>
    ''' <returns>Returns mass of the section</returns>
    Public Function Mass()
        Return girders(1).getmass
    End Function

    ''' <summary>
    ''' Draw the section in illustration.
    ''' </summary>
    ''' <param name="illustration">Input. PictureBox in which section will be drawn</param>
    ''' <param name="graphics">Input. Graphics of illustration</param>
    Public Overridable Sub Draw2DSection(ByRef illustration As PictureBox, ByRef graphics As System.Drawing.Graphics)

        sectionGraphics.define(illustration, illustration.BackColor, True, 1)
        sectionGraphics.clearBackGround()
        Dim sc As Double
        sc = getScale(illustration)
        For i = 1 To girders.Count - 1
            girders(i).Draw2DSection(sectionGraphics, illustration, graphics, sc)
        Next

        PlotDimensions(illustration, sc)

        sectionGraphics.RenderInPicture(graphics)
    End Sub

    Public Overridable Sub PlotDimensions(ByRef illustration As PictureBox, scale As Double)

    End Sub

    Public Overridable Function getScale(ByRef illustrationobject As PictureBox)
        MsgBox("PlotSection is not defined in DeckSection")
        Return 1
    End Function

    Public Overridable Function DrawSlabs(ByVal xc As Double, ByVal yc As Double, ByVal z As Double, vertexId As Integer, connectWithPrevious As Boolean, ByVal thetax As Double, ByVal thetay As Double, ByVal thetaz As Double)
        MsgBox("DrawSlabs is not defined in DeckSection")
        Return 1
    End Function
    Public Overridable Function DrawGirders(ByVal xc As Double, ByVal yc As Double, ByVal z As Double, ByVal vertexId As Integer, connectWithPrevious As Boolean, ByVal thetax As Double, ByVal thetay As Double, ByVal thetaz As Double)
        MsgBox("DrawGirders is not defined in DeckSection")
        Return 1
    End Function
    Public Overridable Function getIntermediateSectionLinear(ByVal sec2 As Object, ByVal per As Double)
        MsgBox("getIntermediateSectionLinear is not defined in DeckSection")
        Return 1
    End Function
    Public Overridable Function getIntermediateSection(ByRef Li As Double, ByRef splineList As ParabolaSectionData)
        MsgBox("getIntermediateSection is not defined in DeckSection")
        Return 1
    End Function

    Public Overridable Function GetSplineValue(ByVal i)
        MsgBox("GetSplineValue is not defined in DeckSection")
        Return 1
    End Function
    Public Overridable Function SplineParNum()
        MsgBox("SplineParNum is not defined in DeckSection")
        Return 1
    End Function


End Class
''' <summary>
''' Defines an elastic material
''' </summary>
Public Class Elastic
    ''' <summary>
    ''' Elasticity modulus
    ''' </summary>
    Public YoungsModulus As Double
    ''' <summary>
    ''' Shear modulus
    ''' </summary>
    Public ShearModulus As Double
    ''' <summary>
    ''' Density
    ''' </summary>
    Public Density As Double

    Public Sub New()

    End Sub
    ''' <summary>
    ''' Defines an elastic material
    ''' </summary>
    ''' <param name="E">Input. Elasticity modulus</param>
    ''' <param name="G">Input. Shear modulus</param>
    ''' <param name="rho">Input. Density</param>
    Public Sub New(ByVal E, ByVal G, ByVal rho)
        Me.YoungsModulus = E
        Me.ShearModulus = G
        Me.Density = rho
    End Sub
End Class
