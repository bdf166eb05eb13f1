' Models a circular concrete pile section, optionally reinforced with user-defined bar layers,
' embedded or external steel beams and prestress, and derives stiffness, area, mass, size and
' perimeter values from its public fields, scaling steel contributions by the ratio of steel to
' concrete modulus. The fields are mirrored into a ConcreteSection by
' ParametrizationConcreteSection, which runs at the end of construction, cloning and XML reading,
' and ParametrizationFromConcreteSection copies values back the other way.
' ParametrizationConcreteDetailedSection needs that ConcreteSection and builds capacity envelopes
' about two axes, and GetChecks and GetChecksYY need those envelopes. The class also writes and
' reads XML, draws 2D views, builds 33-vertex 3D meshes (32 rim points plus a centre), and prints
' material and section definitions for a numbered structural model.
Option Explicit On
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Xml
Imports HelixPile.ModMain
Friend Class ConcreteCirSec
    Inherits ParentSection

    Public SectionType As Integer = 0
    ''' <summary>
    ''' Outer diameter. Every gross property starts from it: area is pi*D^2/4 and inertia is
    ''' pi*D^4/64, so D=50 gives about 1963.5 and 306796. The 3D mesh uses D*ConvDX as a diameter,
    ''' which gives a radius of half that.
    ''' </summary>
    Public D As Double
    ''' <summary>
    ''' Bar centre coordinate. It is copied to CentreCoord of both rebar groups and sent to the
    ''' analysis section as hc*ConvDX. The constructor also derives the default shear spacing from
    ''' it, as 2*hc.
    ''' </summary>
    Public hc As Double
    ''' <summary>
    ''' hcClear goes to Cclear of both rebar groups, and ClearanceType goes to the ConcreteSection
    ''' of the same name.
    ''' </summary>
    Public hcClear As Double
    Public ClearanceType As Integer
    ''' <summary>
    ''' Number of longitudinal bars, stored as Position2 of the rebar groups. WizardInput treats the
    ''' value 1 specially and replaces the ring with a single user-defined bar at the centre.
    ''' </summary>
    Public Nlong As Single
    ''' <summary>
    ''' Area of one longitudinal bar. Wherever a diameter is needed it is derived as
    ''' sqrt(4*Along/pi), so Along=3.1416 gives a diameter of 2.
    ''' </summary>
    Public Along As Single
    Public Nbundle As Single
    ''' <summary>
    ''' Atrans is the area of one transverse bar, from which the shear bar diameter is derived.
    ''' Strans is kept and written to XML but does not feed ParametrizationConcreteSection.
    ''' </summary>
    Public Atrans As Single
    Public Strans As Single
    ''' <summary>
    ''' Ieq and Aeq cache the last result of getI, getA or getAbearing. getA and getAbearing both
    ''' overwrite Aeq, so the value written to XML depends on which of them ran last.
    ''' </summary>
    Public Ieq As Single
    Public Aeq As Single
    ''' <summary>
    ''' Indices into ModMain.Concrete and ModMain.RebarSteel. CheckMaterialIndexes clamps them
    ''' before each rebuild of the ConcreteSection.
    ''' </summary>
    Public ConcreteId As Integer
    Public SteelRebarId As Integer
    Public nameLong As String
    Public nameTrans As String
    ''' <summary>
    ''' ShearSpace is the vertical shear spacing and sh is the horizontal one. They map to
    ''' ShearSpacingVertical and ShearSpacingHorizontal and are stored in XML as Sv and Sh.
    ''' </summary>
    Public ShearSpace As Double
    Public sh As Double

    ''' <summary>
    ''' Library view of this section, rebuilt as a new object on each ParametrizationConcreteSection
    ''' call. Anything derived from an earlier instance, such as the detailed sections, has to be
    ''' rebuilt afterwards.
    ''' </summary>
    Friend SectionConcreteSection As ConcreteSection
    ''' <summary>
    ''' Detailed state at angle 0, created by ParametrizationConcreteDetailedSection. It stays
    ''' Nothing until that runs, and GetChecks dereferences it.
    ''' </summary>
    Friend DetailedSection As SectionAnalysis.SectionState
    ''' <summary>
    ''' Copy of the ConcreteSection and its detailed state analysed at pi/2, used by GetChecksYY.
    ''' </summary>
    Friend SectionConcreteSectionYY As ConcreteSection
    Friend DetailedSectionYY As SectionAnalysis.SectionState

    Public hasUserDefinedReinforcement As Boolean
    ''' <summary>
    ''' Read only when hasUserDefinedReinforcement is True. The flag and the list are copied,
    ''' written and rebuilt together.
    ''' </summary>
    Public UserRebars As New List(Of ReinforcementLayer)

    Public hasSteelBeams As Boolean
    ''' <summary>
    ''' Steel beams with their position data. Members check IsInterior to decide whether a beam adds
    ''' to area, diameter and perimeter.
    ''' </summary>
    Public PositionedBeams As New List(Of PositionedSteelBeam)

    ''' <summary>
    ''' Drawing helpers that are reused for every DrawSection and DrawSide call.
    ''' </summary>
    Public SectionGraphics As New GraphicsConcreteCircular
    Public SideGraphics As New GraphicsConcreteCircularSide

    '____________________PRESTRESS_________________________
    Public PRS As New PrestressParameters()

    'io so quanti vertex calcolare per maneggiare meglio i ferri longitudinali.
    Public numVertex As Integer = 33 * 3
    ''' <summary>
    ''' Sizes that match the 3D arrays built below. numVertex is 99, which is 33 vertices times 3
    ''' coordinates. 16*6=96 is the length of SectionIndices, 32*6=192 is the length of SideIndices,
    ''' and 8*8=64 is the length of the wire index arrays.
    ''' </summary>
    Public numIndices As Integer = 16 * 6
    Public numSideNdices As Integer = 32 * 6
    Public numWireIndices As Integer = 8 * 8
    Public numWireSideIndices As Integer = 8 * 8
    ''' <summary>
    ''' Sets defaults from the shared rebar table, using entry 3 for the longitudinal bar and entry
    ''' 1 for the transverse bar, with D=50, hc=5 and 10 bars. It then builds
    ''' SectionConcreteSection, so a newly constructed instance already has one.
    ''' </summary>
    Public Sub New(ByVal name As Object)
        Me.Name = name
        Me.ConcreteId = 0
        Me.nameLong = MOD_Concrete.Rebars(3).Name
        Me.nameTrans = MOD_Concrete.Rebars(1).Name
        Me.SteelRebarId = 0
        Me.D = 50
        Me.hc = 5
        Me.Nlong = 10
        Me.Along = MOD_Concrete.Rebars(3).SteelArea
        Me.Nbundle = 1
        Me.Atrans = MOD_Concrete.Rebars(1).SteelArea
        Me.Strans = 10
        ' With the defaults, ShearSpace = 2*5 = 10, and sh takes the same value.
        Me.ShearSpace = Me.hc * 2
        Me.sh = Me.ShearSpace

        ' Must come last, because it copies every field assigned above into the new
        ' ConcreteSection.
        ParametrizationConcreteSection()
    End Sub

    ''' <summary>
    ''' Clamps both indices into the range 0 to the upper bound of their global array. For example,
    ''' -1 becomes 0, and 12 becomes 9 when the array's upper bound is 9. Nothing is returned.
    ''' </summary>
    Public Overrides Function CheckMaterialIndexes()
        SteelRebarId = Math.Max(SteelRebarId, 0)
        ConcreteId = Math.Max(ConcreteId, 0)
        SteelRebarId = Math.Min(SteelRebarId, ModMain.RebarSteel.GetUpperBound(0))
        ConcreteId = Math.Min(ConcreteId, ModMain.Concrete.GetUpperBound(0))
    End Function

    ''' <summary>
    ''' Returns the concrete modulus for ConcreteId. A negative index is raised to 0 first, but no
    ''' upper clamp is applied here.
    ''' </summary>
    Public Overrides Function getE()
        ConcreteId = Math.Max(ConcreteId, 0)
        getE = ModMain.Concrete(ConcreteId).E
    End Function

    ''' <summary>
    ''' Equivalent inertia. It starts from the solid circle pi*D^4/64 and, for each beam, interior
    ''' or exterior, adds its inertia about the rotated axis plus A*CentroidY^2, scaled by Ej/Ec.
    ''' The optional parameters are not used. The result is also stored in Ieq.
    ''' </summary>
    Public Overrides Function getI(Optional ByVal percentage As Single = 1, Optional ByVal previousSectionId As Integer = 0,
                   Optional ByVal isNonPrismatic As Boolean = False)
        Dim Ix, Iy, Aj, Ej As Single

        'AREA POLARE (SABBIA!)
        Ieq = Math.PI * D ^ 4 / 64

        If Me.hasSteelBeams Then
            Dim Ec As Single = ModMain.Concrete(ConcreteId).E
            Dim n As Integer = PositionedBeams.Count
            Dim FI As Single
            For i As Integer = 1 To n
                Ej = PositionedBeams(i - 1).SteelSection.E
                Ix = PositionedBeams(i - 1).SteelSection.Ixx
                Iy = PositionedBeams(i - 1).SteelSection.Iyy
                ' Converts degrees to radians. With Rotation=90, cos(2*FI) = -1 and the rotated
                ' term reduces to Iy; with Rotation=0 it gives Ix.
                FI = PositionedBeams(i - 1).SteelSection.Rotation / 360 * Math.PI * 2
                Aj = PositionedBeams(i - 1).SteelSection.A

                ' Mohr transform of the beam's principal inertias plus the parallel-axis term. For
                ' example, Ix=100, Iy=40, Rotation=0, A=10, CentroidY=5 and Ej/Ec=7 add
                ' 7*(100+250) = 2450.
                Ieq = Ieq +
                       (Ej / Ec * ((Ix + Iy) / 2 + (Ix - Iy) / 2 * Math.Cos(2 * FI) + Aj * PositionedBeams(i - 1).CentroidY ^ 2))
            Next
        End If

        getI = Ieq

    End Function
    ''' <summary>
    ''' Transformed area. It adds pi*D^2/4 to the area of each exterior beam scaled by Es/Ec, and
    ''' skips interior beams. For example, D=50, a beam with A=10 and a modulus ratio of
    ''' 200000/30000 give about 1963.5 + 66.7.
    ''' </summary>
    Public Overrides Function getA(Optional ByVal Isplugged As Boolean = False, Optional ByVal percentage As Single = 1, Optional ByVal previousSectionId As Integer = 0,
                   Optional ByVal isNonPrismatic As Boolean = False)
        Dim t As Single
        'AREA
        Aeq = Math.PI * D ^ 2 / 4
        If Me.hasSteelBeams Then
            Dim Ec As Single = ModMain.Concrete(ConcreteId).E
            Dim n As Integer = PositionedBeams.Count
            For i As Integer = 1 To n
                If (Not PositionedBeams(i - 1).IsInterior) Then
                    t = PositionedBeams(i - 1).SteelSection.E
                    Aeq = Aeq + t / Ec * PositionedBeams(i - 1).SteelSection.A
                End If
            Next
        End If

        getA = Aeq

    End Function

    ''' <summary>
    ''' Sums concrete area times the unit weight of the chosen concrete, plus every beam's area
    ''' times the unit weight of ModMain.Steel(0), regardless of IsInterior. It then divides by
    ''' Water.Height times ConvG of the first design section. If that product is 0, the Double
    ''' division yields Infinity or NaN and no exception is raised.
    ''' </summary>
    Public Function getMass()

        Dim A As Double
        Dim i As Integer
        Dim NN As Integer
        'dim area 
        A = Math.PI * D ^ 2 / 4 * ModMain.Concrete(ConcreteId).g

        'add contribution of steel beams
        If hasSteelBeams Then
            'area of sub-beam
            NN = PositionedBeams.Count
            For i = 1 To NN
                A = A + ModMain.Steel(0).g * PositionedBeams(i - 1).SteelSection.A
            Next
        End If
        getMass = A / (MOD_3D_Project.Project3D.DesignSections(0).Water.Height * MOD_3D_Project.Project3D.DesignSections(0).ProjectInfo.ConvG)

    End Function
    ''' <summary>
    ''' Same loop as getA, but exterior beam areas are added without modular scaling. It overwrites
    ''' Aeq as well.
    ''' </summary>
    Public Overrides Function getAbearing(Optional ByVal Isplugged As Boolean = False, Optional ByVal percentage As Single = 1, Optional ByVal previousSectionId As Integer = 0,
                   Optional ByVal isNonPrismatic As Boolean = False)
        Aeq = Math.PI * D ^ 2 / 4
        If Me.hasSteelBeams Then
            Dim Ec As Single = ModMain.Concrete(ConcreteId).E
            Dim n As Integer = PositionedBeams.Count
            For i As Integer = 1 To n
                If (Not PositionedBeams(i - 1).IsInterior) Then
                    Aeq = Aeq + PositionedBeams(i - 1).SteelSection.A
                End If
            Next
        End If

        getAbearing = Aeq

    End Function
    ''' <summary>
    ''' This section reports no soil bearing area.
    ''' </summary>
    Public Overrides Function getAbearingSoil(Optional ByVal Isplugged As Boolean = False)

        Return 0

    End Function

    ''' <summary>
    ''' Returns 0 whatever arguments are passed.
    ''' </summary>
    Public Overrides Function getOmega(Optional ByRef tampered As Object = False, Optional ByRef previousSectionid As Object = 0, Optional ByRef Li As Object = 0)

        Return 0

    End Function
    ''' <summary>
    ''' Packs scaled properties into an ElasticSection. The same scaleI*getI() value is passed for
    ''' both axes, scaleA also scales the mass, and scaleX scales getD() for both diameter slots.
    ''' Each getter recomputes its value and refreshes the caches.
    ''' </summary>
    Public Overrides Function getElasticSection(ByVal id As Object, ByVal scaleA As Object, ByVal scaleX As Object, ByVal scaleE As Object, ByVal scaleI As Object, Optional ByVal istapered As Object = False, Optional ByRef previoussectionid As Object = 0, Optional ByRef percentage As Object = 1) As Object
        Dim ELE As New ElasticSection
        ELE.inputElastic(id, scaleA * getA(), scaleE * getE(), scaleI * getI(), scaleI * getI(), scaleA * getMass(), scaleX * getD(), scaleX * getD())
        Return ELE
    End Function

    ''' <summary>
    ''' Returns 0 as soon as one exterior beam is found, and 1 when there are no beams or every beam
    ''' is interior.
    ''' </summary>
    Public Overrides Function getExternalMaterial()
        If Me.hasSteelBeams Then
            Dim n As Integer = PositionedBeams.Count

            For i As Integer = 1 To n
                If Not PositionedBeams(i - 1).IsInterior Then
                    Return 0
                End If
            Next
            Return 1
        Else
            Return 1
        End If

    End Function
    ''' <summary>
    ''' Largest of D and the D of each exterior beam whose Type is not 0. For example, D=50 with an
    ''' exterior beam of D=60 gives 60, while a Type 0 beam is ignored whatever its size.
    ''' </summary>
    Public Overrides Function getD(Optional ByVal percentage As Single = 1, Optional ByVal previousSectionId As Integer = 0,
               Optional ByVal isNonPrismatic As Boolean = False)
        Dim previous As Double
        previous = D
        If Me.hasSteelBeams Then
            Dim n As Integer = PositionedBeams.Count

            For i As Integer = 1 To n

                If (Not (PositionedBeams(i - 1).IsInterior)) Then

                    If PositionedBeams(i - 1).SteelSection.Type <> 0 Then
                        previous = Math.Max(previous, PositionedBeams(i - 1).SteelSection.D)
                    End If

                End If

            Next
        End If
        getD = previous
    End Function
    ''' <summary>
    ''' Applies the same rule as getD to give the side dimension.
    ''' </summary>
    Public Overrides Function getDside(Optional ByVal percentage As Single = 1, Optional ByVal previousSectionId As Integer = 0,
                Optional ByVal tampered As Boolean = False)
        Dim previous As Double
        previous = D
        If Me.hasSteelBeams Then
            Dim n As Integer = PositionedBeams.Count

            For i As Integer = 1 To n

                If (Not (PositionedBeams(i - 1).IsInterior)) Then

                    If PositionedBeams(i - 1).SteelSection.Type <> 0 Then
                        previous = Math.Max(previous, PositionedBeams(i - 1).SteelSection.D)
                    End If
                End If
            Next
        End If
        getDside = previous

    End Function
    ''' <summary>
    ''' Largest of pi*D and steelBeamPerimeter of each exterior beam whose Type is not 0. It is
    ''' computed in Single.
    ''' </summary>
    Public Overrides Function getPerimeter(Optional ByVal percentage As Single = 1, Optional ByVal previousSectionId As Integer = 0,
                Optional ByVal isNonPrismatic As Boolean = False)
        Dim previous As Single
        previous = Math.PI * D
        If Me.hasSteelBeams Then
            Dim n As Integer = PositionedBeams.Count

            For i As Integer = 1 To n

                If (Not (PositionedBeams(i - 1).IsInterior)) Then
                    If PositionedBeams(i - 1).SteelSection.Type <> 0 Then
                        previous = Math.Max(previous, steelBeamPerimeter(PositionedBeams(i - 1).SteelSection))
                    End If
                End If
            Next
        End If
        getPerimeter = previous
    End Function
    ''' <summary>
    ''' The clone is built through the constructor, so it first gets defaults and a ConcreteSection,
    ''' and then every stored field is overwritten. Layers and beams pass through the copy helpers
    ''' one by one. Ieq and Aeq are not copied; the clone refreshes them on its first getter call.
    ''' </summary>
    Public Overrides Function cloneMe()
        Dim CloneSection As New ConcreteCirSec(Me.Name)


        CloneSection.SectionType = SectionType
        CloneSection.D = D
        CloneSection.hc = hc
        CloneSection.hcClear = hcClear
        CloneSection.ClearanceType = ClearanceType
        CloneSection.Nlong = Nlong
        CloneSection.Along = Along
        CloneSection.Nbundle = Nbundle
        CloneSection.Atrans = Atrans
        CloneSection.Strans = Strans
        CloneSection.ShearSpace = ShearSpace
        CloneSection.sh = sh
        CloneSection.nameLong = nameLong
        CloneSection.nameTrans = nameTrans
        CloneSection.ConcreteId = ConcreteId
        CloneSection.SteelRebarId = SteelRebarId

        CloneSection.hasUserDefinedReinforcement = hasUserDefinedReinforcement
        If Me.hasUserDefinedReinforcement Then
            Dim NN As Integer = UserRebars.Count
            For i As Integer = 1 To NN
                CloneSection.UserRebars.Add(copyReinforcmentLayer(UserRebars(i - 1)))
            Next
        End If

        Dim g As Integer
        CloneSection.hasSteelBeams = hasSteelBeams
        If Me.hasSteelBeams Then
            g = PositionedBeams.Count
            For i As Integer = 1 To g
                CloneSection.PositionedBeams.Add(copyPositionedSteelBeam(PositionedBeams(i - 1)))
            Next
        End If

        ' Prestress must be copied before the rebuild below, because
        ' ParametrizationConcreteSection copies PRS into the new ConcreteSection.
        PRS.Copy(CloneSection.PRS)

        'Genera la sezione di calcestruzzo 
        CloneSection.ParametrizationConcreteSection()


        Return CloneSection

    End Function
    ''' <summary>
    ''' Returns the transformed area from getA. isPlugged is ignored.
    ''' </summary>
    Public Function getVolume(ByRef isPlugged As Object)
        Return getA()
    End Function

    ''' <summary>
    ''' Feeds the section graphics with D, hc, the bar counts, the bar diameter derived from Along,
    ''' the beams, the user layers and the prestress, then renders them onto the given Graphics.
    ''' </summary>
    Public Overrides Sub DrawSection(ByRef illustration As System.Windows.Forms.PictureBox, ByRef graphics As Drawing.Graphics, Optional ByVal percentage As Single = 1, Optional ByVal previousSectionId As Integer = 0,
               Optional ByVal isNonPrismatic As Boolean = False)

        SectionGraphics.define(illustration, illustration.BackColor, False, 0)

        SectionGraphics.inputDrawdata(D, hc, Nbundle, Nlong, Math.Sqrt((Along * 4) / Math.PI), Nbundle, PositionedBeams, hasSteelBeams, hasUserDefinedReinforcement, UserRebars, PRS)
        SectionGraphics.rendering(graphics)

    End Sub
    ''' <summary>
    ''' Only the diameter, converted by ConvDX, describes the section in the side view. The
    ''' remaining arguments position and scale it along the pile.
    ''' </summary>
    Public Overrides Sub DrawSide(ByRef illustration As System.Windows.Forms.PictureBox, ByRef graphics As Drawing.Graphics, ByRef mybuffer As BufferedGraphics, ByVal Lall As Single,
           ByVal DL As Single, ByVal Li As Single, ByVal scaleX As Single, ByVal scaleY As Single, ByVal pointofAxis As Single, Optional ByVal isNonPrismatic As Boolean = False,
           Optional ByVal previousSectionId As Integer = 0)

        SideGraphics.define(illustration, illustration.BackColor, True, mybuffer)
        SideGraphics.inputDrawdata(D * MOD_3D_Project.GeneralInfo.ConvDX, Lall, DL, pointofAxis, Li, scaleX, scaleY)
        SideGraphics.draw()
    End Sub

    ''' <summary>
    ''' Writes one NonHelicalSection element tagged with ID. Numbers and flags become text through
    ''' implicit conversion. Layers and beams are written only when their flag is True, after the
    ''' flag element. PRS writes its own child, and WriteEndElement closes the element opened at the
    ''' start.
    ''' </summary>
    Public Sub WriteToXML(ByRef x As XmlWriter, ByRef ID As String)

        Dim i As Integer
        x.WriteStartElement("NonHelicalSection")
        x.WriteAttributeString("ID", ID)

        'SectionType = 0 RETTANGOLARE   , SectionType = 1 Circolare
        'Scrivi nuovi elementi
        x.WriteElementString("SectionType", SectionType)
        
        x.WriteElementString("UnitSystem", MOD_3D_Project.Project3D.GeneralInfo.UnitSystem)
        x.WriteElementString("Name", Name)
        x.WriteElementString("D", D)
        x.WriteElementString("hc", hc)
       
        x.WriteElementString("Nlong", Nlong)
        x.WriteElementString("Along", Along)
        x.WriteElementString("Nbundle", Nbundle)
        x.WriteElementString("Atrans", Atrans)
        x.WriteElementString("Strans", Strans)

        ' These are the cached values from the most recent getI and getA or getAbearing calls, not
        ' values recomputed here.
        x.WriteElementString("Ieq", Ieq)
        x.WriteElementString("Aeq", Aeq)
        x.WriteElementString("ConcreteId", ConcreteId)
        x.WriteElementString("SteelRebarId", SteelRebarId)
        x.WriteElementString("nameLong", nameLong)
        x.WriteElementString("nameTrans", nameTrans)

        ' ShearSpace is written under both Sv and ShearSpace. ReadFromXML takes it from Sv only.
        x.WriteElementString("Sh", sh)
        x.WriteElementString("Sv", ShearSpace)
        x.WriteElementString("ShearSpace", ShearSpace)


        x.WriteElementString("ClearanceType", ClearanceType)
        x.WriteElementString("hcClear", hcClear)

        x.WriteElementString("hasUserDefinedReinforcement", hasUserDefinedReinforcement)
        If Me.hasUserDefinedReinforcement Then
            Dim p As Integer = UserRebars.Count
            For i = 1 To p

                WriteReinforcementLayerXML(x, ID, UserRebars(i - 1))

            Next
        End If

        x.WriteElementString("hasSteelBeams", hasSteelBeams)
        If Me.hasSteelBeams Then
            Dim p As Integer = PositionedBeams.Count
            For i = 1 To p

                WritePositionedSteelBeamXML(PositionedBeams(i - 1), x, ID)

            Next
        End If


        PRS.WriteXML(x, "PRS")

        x.WriteEndElement() 'END SECTION XML

    End Sub


    ''' <summary>
    ''' Dispatches on each child's name and ignores unknown names. Text becomes numbers or booleans
    ''' through implicit conversion, so non-numeric text throws. Beams and layers are appended to
    ''' the existing lists without clearing them. The ConcreteSection is rebuilt at the end.
    ''' </summary>
    Public Sub ReadFromXML(ByRef xL As XmlNode)
        For Each element As XmlNode In xL.ChildNodes
            Select Case element.LocalName
                Case "Name"
                    Name = element.InnerText
                Case "D"
                    D = element.InnerText
              
                Case "hc"
                    hc = element.InnerText
                Case "Nlong"
                    Nlong = element.InnerText
                Case "Along"
                    Along = element.InnerText
                Case "Nbundle"
                    Nbundle = element.InnerText
                Case "Atrans"
                    Atrans = element.InnerText
                Case "Strans"
                    Strans = element.InnerText

                Case "Ieq"
                    Ieq = element.InnerText

                Case "Aeq"
                    Aeq = element.InnerText

                Case "ConcreteId"
                    ConcreteId = element.InnerText

                Case "SteelRebarId"
                    SteelRebarId = element.InnerText

                Case "nameLong"
                    nameLong = element.InnerText

                Case "nameTrans"
                    nameTrans = element.InnerText

                Case "hasSteelBeams"
                    hasSteelBeams = element.InnerText

                Case "Sh"
                    sh = element.InnerText
                Case "Sv"
                    ShearSpace = element.InnerText

                Case "PositionedSteelBeam"

                    ' Appends an empty beam first and then fills the last list entry from the
                    ' element.
                    PositionedBeams.Add(New PositionedSteelBeam)
                    ReadPositionedSteelBeamXML(PositionedBeams(PositionedBeams.Count - 1), element)


                Case "hasUserDefinedReinforcement"
                    hasUserDefinedReinforcement = element.InnerText

                Case "ReinforcementLayer"
                    UserRebars.Add(New ReinforcementLayer)
                    ReadReinforcementLayerXML(element, UserRebars(UserRebars.Count - 1))


                Case "PrestressParameters"
                    PRS.ReadXML(element.ChildNodes)

                Case "ClearanceType"
                    ClearanceType = element.InnerText
                Case "hcClear"
                    hcClear = element.InnerText

            End Select
        Next
        ' Rebuilds the library section from the loaded values. On the way, CheckMaterialIndexes
        ' clamps any out-of-range ConcreteId or SteelRebarId that was read.
        Me.ParametrizationConcreteSection()

    End Sub

    ''' <summary>
    ''' Replaces SectionConcreteSection with a new object built from the fields. The steps are:
    ''' clamp material indices, set type, materials and height, create one top bar group, mirror it
    ''' into the bottom group, set shear bars and spacings, and copy user layers, beams and
    ''' prestress.
    ''' </summary>
    Public Sub ParametrizationConcreteSection()

        CheckMaterialIndexes()
        SectionConcreteSection = New ConcreteSection(1)
        SectionConcreteSection.Name = Name

        SectionConcreteSection.Type = 4

        SectionConcreteSection.ConcMatIndex = ConcreteId
        SectionConcreteSection.RebarMatIndex = SteelRebarId

        SectionConcreteSection.Height = D

        ' Resizes RStop to a single group and replaces any groups the constructor made.
        ReDim SectionConcreteSection.RStop(0)
        SectionConcreteSection.RStop(0) = New SectionModule.RebarGroup
        SectionConcreteSection.RStop(0).Bar.Diameter = Math.Sqrt((4 * Along) / Math.PI)
        SectionConcreteSection.RStop(0).Bar.Name = nameLong
        SectionConcreteSection.RStop(0).Bar.SteelArea = Along
        SectionConcreteSection.RStop(0).Position2 = Nlong
        SectionConcreteSection.RStop(0).CentreCoord = hc

        SectionConcreteSection.RStop(0).Cclear = hcClear

        SectionConcreteSection.ClearanceType = ClearanceType

        ' RSbot(0) is not allocated here, so this relies on the ConcreteSection constructor having
        ' created it. It gets the same bar, count and position as the top group.
        SectionConcreteSection.RSbot(0).Bar.Diameter = Math.Sqrt((4 * Along) / Math.PI)
        SectionConcreteSection.RSbot(0).Bar.Name = nameLong
        SectionConcreteSection.RSbot(0).Bar.SteelArea = Along
        SectionConcreteSection.RSbot(0).Position2 = Nlong
        SectionConcreteSection.RSbot(0).CentreCoord = hc
        SectionConcreteSection.RSbot(0).Cclear = hcClear

        SectionConcreteSection.ShearRebar.SteelArea = Atrans
        SectionConcreteSection.ShearRebar.Name = nameTrans
        ' The shear bar diameter comes from its area in the same way, so Atrans=0.785 gives about
        ' 1.
        SectionConcreteSection.ShearRebar.Diameter = Math.Sqrt((4 * Atrans) / Math.PI)
        SectionConcreteSection.ShearSpacingVertical = ShearSpace

        SectionConcreteSection.ShearSpacingHorizontal = sh

        SectionConcreteSection.UseUserRebars = hasUserDefinedReinforcement
        If hasUserDefinedReinforcement Then
            ' Clears the new section's list before copying, so it ends up holding exactly this
            ' object's layers.
            SectionConcreteSection.UserRebars.Clear()
            Dim Nlayer As Integer = UserRebars.Count
            For j As Integer = 1 To Nlayer

                SectionConcreteSection.UserRebars.Add(copyReinforcmentLayer(UserRebars(j - 1)))

            Next
        End If

        SectionConcreteSection.HasSteelBeams = hasSteelBeams
        If hasSteelBeams Then
            Dim Mi As Integer = PositionedBeams.Count
            For i As Integer = 1 To Mi
                ' Beams are added one by one through the copy helper. The list is the one owned by
                ' the freshly created section.
                SectionConcreteSection.SteelBeams.Add(copyPositionedSteelBeam(PositionedBeams(i - 1)))
            Next
        End If
        PRS.Copy(SectionConcreteSection.Prestress)

    End Sub

    ''' <summary>
    ''' Inverse of ParametrizationConcreteSection. It reads geometry and bars from RStop(0) only,
    ''' then copies the given section into SectionConcreteSection. It then clears and refills layers
    ''' and beams when their flags are set and the source lists exist, and finally copies the
    ''' prestress. Nbundle and Strans are left unchanged.
    ''' </summary>
    Friend Sub ParametrizationFromConcreteSection(ByRef concretesection As ConcreteSection)

        Name = concretesection.Name
        D = concretesection.Height
        hc = concretesection.RStop(0).CentreCoord

        Along = concretesection.RStop(0).Bar.SteelArea
        Nlong = concretesection.RStop(0).Position2

        nameLong = concretesection.RStop(0).Bar.Name

        Atrans = concretesection.ShearRebar.SteelArea
        nameTrans = concretesection.ShearRebar.Name
        ConcreteId = concretesection.ConcMatIndex
        SteelRebarId = concretesection.RebarMatIndex

        ShearSpace = concretesection.ShearSpacingVertical
        sh = concretesection.ShearSpacingHorizontal

        hcClear = concretesection.RStop(0).Cclear
        ClearanceType = concretesection.ClearanceType

        ' From here on, SectionConcreteSection carries the argument's values rather than a rebuild
        ' from the fields.
        concretesection.Copy(SectionConcreteSection)

        ' Lists are cleared even when the flag turns out False, so stale layers and beams do not
        ' survive.
        UserRebars.Clear()


        hasUserDefinedReinforcement = concretesection.UseUserRebars
        If hasUserDefinedReinforcement Then

            If concretesection.UserRebars IsNot Nothing Then
                Dim Nlayer As Integer = concretesection.UserRebars.Count
                For j As Integer = 1 To Nlayer

                    UserRebars.Add(copyReinforcmentLayer(concretesection.UserRebars(j - 1)))

                Next
            End If

        End If

        PositionedBeams.Clear()

        hasSteelBeams = concretesection.HasSteelBeams
        If hasSteelBeams Then
            If concretesection.SteelBeams IsNot Nothing Then
                Dim Mi As Integer = concretesection.SteelBeams.Count
                For i As Integer = 1 To Mi

                    PositionedBeams.Add(copyPositionedSteelBeam(concretesection.SteelBeams(i - 1)))

                Next
            End If
        End If
        concretesection.Prestress.Copy(PRS)
    End Sub
    ''' <summary>
    ''' Wizard setup of the basic values. The transverse bar comes from entry 0 of the rebar table.
    ''' SectionConcreteSection is not rebuilt here, so ParametrizationConcreteSection must run
    ''' before it reflects these values.
    ''' </summary>
    Friend Sub WizardInput(ByVal H, ByVal hc, ByVal Along, ByVal Nlong, ByVal barName, ByVal concreteIndex, ByVal steelRebarIndex)

        D = H
        Me.hc = hc
        Me.Along = Along
        Me.Nlong = Nlong
        Me.nameLong = barName

        Atrans = MOD_Concrete.Rebars(0).SteelArea
        nameTrans = MOD_Concrete.Rebars(0).Name

        Me.ConcreteId = concreteIndex
        Me.SteelRebarId = steelRebarIndex

        ' Nlong here is the parameter, which has just been stored in Me.Nlong. A value of 1
        ' becomes a single user-defined bar at the origin with the given area.
        If Nlong = 1 Then
            hasUserDefinedReinforcement = True
            UserRebars.Clear()
            Dim layer As New ReinforcementLayer
            layer.X1 = 0
            layer.Y1 = 0
            layer.nBars = 1
            layer.Bar.Diameter = Math.Sqrt((4 * Along) / Math.PI)
            layer.Bar.Name = barName
            layer.Bar.SteelArea = Along
            UserRebars.Add(layer)
        Else
            hasUserDefinedReinforcement = False
        End If

        ' Only the flag is reset; existing entries in PositionedBeams remain in the list.
        hasSteelBeams = False

    End Sub

    ''' <summary>
    ''' Needs SectionConcreteSection to exist. It sets strengths and design values from the chosen
    ''' code, builds the 0-angle state and its envelope, then copies the section into a pi/2 state.
    ''' The YY envelope is either copied from the XX one or generated separately.
    ''' </summary>
    Public Sub ParametrizationConcreteDetailedSection(ByVal ConcCodeIndex As Object)

        DetailedSection = New SectionAnalysis.SectionState
        Dim PHIc As Double
        Dim NSteels As Boolean
        PHIc = GFRP_DesignCode.Return_PHI_MAT(True, True)

        SectionConcreteSection.SetFcFy(ModMain.Concrete, ModMain.RebarSteel)
        SectionConcreteSection.Pass_Fcd_Fyd(ConcreteCodes(ConcCodeIndex))

        DetailedSection.SetFromConcreteSection(SectionConcreteSection, 0.0R, True, True, True, 0, True, 2, ModMain.Concrete, ModMain.RebarSteel, MOD_3D_Project.Project3D.GeneralInfo)
        DetailedSection.GenerateEnvelope(ModMain.RebarSteel, ModMain.Concrete, SectionConcreteSection, ConcreteCodes(ConcCodeIndex), PHIc, MOD_3D_Project.Project3D.GeneralInfo, False, False, 0)

        SectionConcreteSectionYY = New ConcreteSection(1)
        SectionConcreteSection.Copy(SectionConcreteSectionYY)
        SectionConcreteSectionYY.SetFcFy(ModMain.Concrete, ModMain.RebarSteel)

        SectionConcreteSectionYY.Pass_Fcd_Fyd(ConcreteCodes(ConcCodeIndex))
        DetailedSectionYY = New SectionAnalysis.SectionState

        DetailedSectionYY.SetFromConcreteSection(SectionConcreteSectionYY, Math.PI / 2, True, True, True, 0, True, 2, ModMain.Concrete, ModMain.RebarSteel, MOD_3D_Project.Project3D.GeneralInfo)

        ' NSteels stays True when beams are off, the list is empty, or every beam's Type is 1 or
        ' 5. In that case the 0-angle strains and capacities are copied to YY instead of being
        ' computed again.
        NSteels = True
        If SectionConcreteSection.SteelBeams.Count > 0 Then
            If SectionConcreteSection.HasSteelBeams Then
                For Each SBM As PositionedSteelBeam In SectionConcreteSection.SteelBeams
                    ' Stops at the first beam of any other type, which forces a separate YY
                    ' envelope.
                    If SBM.SteelSection.Type <> 1 And SBM.SteelSection.Type <> 5 Then NSteels = False : Exit For
                Next
            End If
        End If

        If NSteels Then
            Array_Copy(DetailedSection.Strains, DetailedSectionYY.Strains)
            Array_Copy(DetailedSection.Capacities, DetailedSectionYY.Capacities)
        Else
            DetailedSectionYY.GenerateEnvelope(ModMain.RebarSteel, ModMain.Concrete, SectionConcreteSectionYY, ConcreteCodes(ConcCodeIndex), PHIc, MOD_3D_Project.Project3D.GeneralInfo, False, True, Math.PI / 2)
        End If

    End Sub


    ''' <summary>
    ''' Runs the combined checks on DetailedSection for the given loads. The results are placed in a
    ''' one-element array, which is returned. DetailedSection must already be built.
    ''' </summary>
    Public Function GetChecks(ByVal Myl, ByVal Fstr1)

        Dim con(0) As ConcreteCheckResults

        DetailedSection.Calculate_CombinedSTRChecks(Myl, con, Fstr1, True)


        Return con

    End Function
    ''' <summary>
    ''' Same as GetChecks, but run on the pi/2 state.
    ''' </summary>
    Public Function GetChecksYY(ByVal Myl, ByVal Fstr1)

        Dim con(0) As ConcreteCheckResults

        DetailedSectionYY.Calculate_CombinedSTRChecks(Myl, con, Fstr1, True)

        Return con

    End Function

    ''' <summary>
    ''' Refreshes strengths, height and the top group centre before returning the shared
    ''' ConcreteSection. The caller receives the same object this class keeps, not a copy.
    ''' </summary>
    Public Function getConcreteSection()
        'Assegno le dimensioni e il rivestimento delle sezioni in calcestruzzo nella libreria
        SectionConcreteSection.SetFcFy(ModMain.Concrete, ModMain.RebarSteel)
        SectionConcreteSection.Height = D

        SectionConcreteSection.RStop(0).CentreCoord = hc
        ' For unit system 6 only, the height is rounded to 6 decimals.
        If MOD_3D_Project.Project3D.GeneralInfo.UnitSystem = 6 Then
            SectionConcreteSection.Height = Math.Round(SectionConcreteSection.Height, 6)
        End If

        Return SectionConcreteSection
    End Function
    Public Function getDetailedSection()

        Return DetailedSection

    End Function
    Public Function getDetailedSectionYY()

        Return DetailedSectionYY

    End Function

    ''' <summary>
    ''' Converts the library section first and then pulls the converted values back into the fields.
    ''' Reversing these steps would overwrite the conversion with the old field values.
    ''' </summary>
    Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
        SectionConcreteSection.ModifyUnits(U, DoRound)
        ParametrizationFromConcreteSection(SectionConcreteSection)
    End Sub
    ''' <summary>
    ''' Appends one beam with its interior flag and switches beams on. The ConcreteSection is not
    ''' rebuilt here.
    ''' </summary>
    Friend Sub WizardInputSteel(ByRef beam As SteelBeamXml.SteelBeamSection, ByRef internal As Boolean)

        hasSteelBeams = True
        Dim bb As New PositionedSteelBeam

        bb.SteelSection = beam 'locazione della trave di acciaio
        bb.IsInterior = internal
        PositionedBeams.Add(bb)

    End Sub

    ''' <summary>
    ''' Short label chosen by Type: 0 and 2 give fixed titles, 1 gives the shape, and 3 gives the
    ''' diameter with units plus the reinforcement percent. Any other Type leaves S unassigned, so
    ''' the result is Nothing.
    ''' </summary>
    Public Function quickSummary(ByVal Type As Integer)
        Dim S As String
        If Type = 0 Then
            S = " Section "
        ElseIf Type = 1 Then
            If hasSteelBeams And PositionedBeams.Count > 0 Then
                Dim T As String = ""
                Dim m As Integer = PositionedBeams.Count
                For i As Integer = 1 To m
                    T &= ", " & PositionedBeams(i - 1).SteelSection.DES
                Next
                S = "Composite Circular Concrete"
            Else
                S = " Circular Concrete "
            End If
        ElseIf Type = 2 Then
            S = "Section Dimensions"
        ElseIf Type = 3 Then
            S = "D=" & D & MOD_3D_Project.GeneralInfo.UnitD
            If SectionConcreteSection IsNot Nothing Then
                Dim Rp As Double = SectionConcreteSection.ReturnReinforcementPercent()

                ' The percent is appended only when positive and is rounded to 2 decimals; for
                ' example, 1.2345 appears as 1.23%.
                If Rp > 0 Then
                    S &= ", " & GREEK_R & "= " & Math.Round(Rp, 2) & "%"
                End If

            End If
        End If
        quickSummary = S
    End Function

    ''' <summary>
    ''' Returns a 3-by-2 array of label and value rows for shape, dimensions and reinforcement. The
    ''' shape text lists each beam's DES after a comma. With Nlong=10, the reinforcement row reads
    ''' "10 " followed by nameLong.
    ''' </summary>
    Public Overrides Function getSectionDescription(Optional ByVal istampered As Boolean = False, Optional ByRef D2 As Single = 0.0, Optional ByRef Tp2 As Single = 0.0)
        Dim string1(2, 1) As String
        string1(0, 0) = "Shape"
        If hasSteelBeams And PositionedBeams.Count > 0 Then
            Dim T As String = ""
            Dim m As Integer = PositionedBeams.Count
            For i As Integer = 1 To m
                T &= ", " & PositionedBeams(i - 1).SteelSection.DES
            Next

            string1(0, 1) = "Composite Circular Concrete section with" & T
        Else

            string1(0, 1) = " Circular Concrete section"
        End If

        string1(1, 0) = "Section Dimensions"
        string1(1, 1) = "D=" & D & MOD_3D_Project.GeneralInfo.UnitD
        If SectionConcreteSection IsNot Nothing Then
            Dim Rp As Double = SectionConcreteSection.ReturnReinforcementPercent()
            If Rp > 0 Then
                string1(1, 1) &= ",  " & GREEK_R & "= " & Math.Round(Rp, 2) & "%"
            End If
        End If
        string1(2, 0) = "Section Reinforcement"
        If Not hasUserDefinedReinforcement Then

            string1(2, 1) = Nlong & " " & nameLong

        Else
            string1(2, 1) = "User Defined"
        End If


        Return string1


    End Function

    ''' <summary>
    ''' Builds one cross-section ring for the 3D view. vertexId is the index of this ring's first
    ''' vertex in a shared buffer. The side indices reach back 33 vertices, so connectWithPrevious
    ''' must only be True when the previous ring's 33 vertices come directly before this one.
    ''' </summary>
    Public Function DrawSection3D(ByVal xc, ByVal yc, ByVal zc, ByVal vertexId, ByVal connectWithPrevious,
                        ByVal thetax, ByVal thetay, ByVal thetaz, ByVal wireOffset, Optional ByVal color = 0)

        Dim data3D As New SectionGraphicsStorage
        '1____________________VERTEX________________________

        data3D.Sectionvertices = SectionVertices(xc, yc, zc, thetax, thetay, thetaz)
        data3D.Wirevertices = SectionWireVertices(xc, yc, zc, thetax, thetay, thetaz, wireOffset)

        '2____________________INDICES_______________________

        data3D.Sectionindices = SectionIndices(vertexId)

        '3____________________COLOR________________________

        data3D.Sectioncolors = SectionColors(color)

        '4_____________________WIRE________________________
        'All WIREsection faces are squared rectangular
        data3D.Wireindices = WireIndices(vertexId)
        data3D.Wirecolors = WireColors()

        '5_____________________SIDE__________________________'

        If connectWithPrevious Then
            data3D.SideIndices = SideIndices(vertexId)
            data3D.WireSideIndices = New Integer(-1) {}
        End If

        data3D.renderingstyle = 1


        Return data3D

    End Function

    ''' <summary>
    ''' Places 32 rim points at angles j/32*2pi for j = 1 to 32, then the centre at slot 32, then
    ''' rotates each point about the centre. The variable holds a diameter, which is halved to give
    ''' the radius. For example, D=50, ConvDX=1 and a centre at the origin put the first point at
    ''' about (24.52, 4.88).
    ''' </summary>
    Function SectionVertices(ByVal xc, ByVal yc, ByVal zc, ByVal thetax, ByVal thetay, ByVal thetaz)


        Dim internalRadius As Double = D * MOD_3D_Project.GeneralInfo.ConvDX
        Dim j As Integer
        Dim vertices(98) As Single

        'OUTER RADIUS
        For j = 1 To 32
            vertices(3 * (j - 1)) = xc + (internalRadius / 2) * Math.Cos((j / 32) * 2 * Math.PI)
            vertices(3 * (j - 1) + 1) = yc + (internalRadius / 2) * Math.Sin((j / 32) * 2 * Math.PI)
            vertices(3 * (j - 1) + 2) = zc
        Next

        vertices(96) = xc
        vertices(97) = yc
        vertices(98) = zc

        Dim tampered As Double
        ' vertices.Count/3 is 33, so the centre is rotated too; it stays in place because it is
        ' the pivot.
        For tampered = 1 To (vertices.Count / 3)

            rotatePoint(vertices(3 * (tampered - 1)), vertices(3 * (tampered - 1) + 1), vertices(3 * (tampered - 1) + 2), xc, yc, zc, thetax, thetay, thetaz)
        Next

        Return vertices

    End Function

    ''' <summary>
    ''' Triangle fan with the centre (vertexId+32) as the shared corner and consecutive rim points
    ''' as the other two corners. The closing triangle joins rim points 31 and 0, giving 32
    ''' triangles and 96 indices.
    ''' </summary>
    Function SectionIndices(ByVal vertexId)

        Dim indices(95) As Integer
        Dim i As Integer
        'OUTER
        For i = 1 To 31
            indices(3 * (i - 1)) = vertexId + 32
            indices(3 * (i - 1) + 1) = vertexId + i - 1
            indices(3 * (i - 1) + 2) = vertexId + i 'dentro
        Next

        indices(93) = vertexId + 32
        indices(94) = vertexId + 31
        indices(95) = vertexId + 0
        Return indices

    End Function

    ''' <summary>
    ''' One RGB triple per vertex, 33 in all. Colour 0 adds sine shading of up to 0.23 on top of
    ''' DarkGray. Any other value gives a red ramp 0.7-0.15*cos(2*pi*i/33), which stays between 0.55
    ''' and 0.85, with green and blue at 0.
    ''' </summary>
    Function SectionColors(ByVal color) 'Al momento, non so come ti comporti se la metti in loop

        Const numColor As Integer = 33
        Dim i As Integer

        Dim colors(98) As Single

        'COLORE LAMIERA
        If color = 0 Then
            For i = 1 To numColor

                colors(3 * i - 3) = System.Drawing.Color.DarkGray.R / 255 + Math.Sin(i * Math.PI / (numColor + 0)) * 0.23
                colors(3 * i - 2) = System.Drawing.Color.DarkGray.G / 255 + Math.Sin(i * Math.PI / (numColor + 0)) * 0.23
                colors(3 * i - 1) = System.Drawing.Color.DarkGray.B / 255 + Math.Sin(i * Math.PI / (numColor + 0)) * 0.23

            Next
        Else
            'Colorazione dello scheletro metallico
            For i = 1 To numColor

                colors(3 * i - 3) = 0.7 - Math.Cos(i * 2 * Math.PI / ((numColor + 0))) * 0.15
                colors(3 * i - 2) = 0.0
                colors(3 * i - 1) = 0.0

            Next
        End If
        Return colors

    End Function

    ''' <summary>
    ''' Two triangles per rim edge join points i-1 and i of this ring to the same points 33 indices
    ''' back in the previous ring. Together with the closing quad between points 31 and 0, that
    ''' makes 32 quads and 192 indices. The centre vertex is not used.
    ''' </summary>
    Function SideIndices(ByVal vertexId)

        Dim indices(191) As Integer
        Dim i As Integer
        Dim nSide As Integer = 33

        For i = 1 To 31
            indices(6 * (i - 1)) = vertexId + i - 1
            indices(6 * (i - 1) + 1) = vertexId + i
            indices(6 * (i - 1) + 2) = vertexId + i - 1 - nSide
            indices(6 * (i - 1) + 3) = vertexId + i - 1 - nSide
            indices(6 * (i - 1) + 4) = vertexId + i - nSide
            indices(6 * (i - 1) + 5) = vertexId + i
        Next


        indices(186) = vertexId + 0
        indices(187) = vertexId + 31
        indices(188) = vertexId + 0 - nSide
        indices(189) = vertexId + 0 - nSide
        indices(190) = vertexId + 31 - nSide
        indices(191) = vertexId + 31


        Return indices

    End Function

    ''' <summary>
    ''' Same as SectionVertices, but the diameter is enlarged by offset/2, so the radius grows by
    ''' offset/4; an offset of 2 moves the wire 0.5 outside the surface.
    ''' </summary>
    Function SectionWireVertices(ByVal xc, ByVal yc, ByVal zc, ByVal thetax, ByVal thetay, ByVal thetaz, ByVal offset)

        Dim internalRadius As Double = D * MOD_3D_Project.GeneralInfo.ConvDX + offset / 2, j As Integer
        Dim vertices(98) As Single

        'OUTER RADIUS
        For j = 1 To 32
            vertices(3 * (j - 1)) = xc + (internalRadius / 2) * Math.Cos((j / 32) * 2 * Math.PI)
            vertices(3 * (j - 1) + 1) = yc + (internalRadius / 2) * Math.Sin((j / 32) * 2 * Math.PI)
            vertices(3 * (j - 1) + 2) = zc
        Next

        vertices(96) = xc
        vertices(97) = yc
        vertices(98) = zc

        Dim tampered As Double
        For tampered = 1 To (vertices.Count / 3)

            rotatePoint(vertices(3 * (tampered - 1)), vertices(3 * (tampered - 1) + 1), vertices(3 * (tampered - 1) + 2), xc, yc, zc, thetax, thetay, thetaz)
        Next

        Return vertices

    End Function

    ''' <summary>
    ''' Line list of 32 rim segments, with consecutive pairs followed by the closing pair 0-31,
    ''' giving 64 indices.
    ''' </summary>
    Function WireIndices(ByVal vertexId)

        Dim indices(63) As Integer

        Dim i As Integer
        For i = 1 To 31
            indices(2 * (i - 1)) = vertexId + i - 1
            indices(2 * (i - 1) + 1) = vertexId + i
        Next
        indices(62) = vertexId + 0
        indices(63) = vertexId + 31

        Return indices

    End Function

    ''' <summary>
    ''' Sets all 33 wire vertex colours to black.
    ''' </summary>
    Function WireColors() 'Al momento, non so come ti comporti se la metti in loop

        Const numColor As Integer = 33
        Dim i As Integer
        Dim colors(98) As Single
        For i = 1 To numColor

            colors(3 * i - 3) = 0.0
            colors(3 * i - 2) = 0.0
            colors(3 * i - 1) = 0.0

        Next

        Return colors

    End Function


    ''' <summary>
    ''' Produces the same rim segment list as WireIndices.
    ''' </summary>
    Function WireSideIndices(ByVal vertexId)

        Dim indices(63) As Integer

        Dim i As Integer
        For i = 1 To 31
            indices(2 * (i - 1)) = vertexId + i - 1
            indices(2 * (i - 1) + 1) = vertexId + i
        Next
        indices(62) = vertexId + 0
        indices(63) = vertexId + 31

        Return indices

    End Function

    ''' <summary>
    ''' Translates the point to the centre, rotates it about z, then x, then y, and translates it
    ''' back. Angles are in radians and the order matters. A zero angle skips its step. For example,
    ''' (1,0,0) about the origin with thetaz=pi/2 becomes (0,1,0).
    ''' </summary>
    Public Sub rotatePoint(ByRef x, ByRef y, ByRef z, ByVal xc, ByVal yc, ByVal zc, ByVal thetax, ByVal thetay, ByVal thetaz)

        Dim tX As Single, tY As Single, tZ As Single

        x = x - xc
        y = y - yc
        z = z - zc

        If thetaz <> 0 Then
            tX = (x * Math.Cos(thetaz) - y * Math.Sin(thetaz))
            tY = (x * Math.Sin(thetaz) + y * Math.Cos(thetaz))
            x = tX
            y = tY
        End If

        If thetax <> 0 Then
            tY = (y * Math.Cos(thetax) - z * Math.Sin(thetax))
            tZ = (y * Math.Sin(thetax) + z * Math.Cos(thetax))
            z = tZ
            y = tY
        End If

        If thetay <> 0 Then
            tZ = (z * Math.Cos(thetay) - x * Math.Sin(thetay))
            tX = (z * Math.Sin(thetay) + x * Math.Cos(thetay))
            x = tX
            z = tZ
        End If

        x = x + xc
        y = y + yc
        z = z + zc

    End Sub

    ''' <summary>
    ''' Prints materials and one circular section for the numbered model. Two identical concrete
    ''' materials take materialId and materialId+1, rebar steel takes materialId+2, and beam k takes
    ''' materialId+2+k. Both counters are advanced for the next caller.
    ''' </summary>
    Public Sub GenerateSection(ByRef sectionId As Integer, ByRef materialId As Integer)

        Dim conversionFactorP As Double
        Dim conversionFactorLL As Double = MOD_3D_Project.GeneralInfo.ConvDX ^ 4
        Dim conversionFactorL2 As Double = MOD_3D_Project.GeneralInfo.ConvDX ^ 2
        Dim conversionFactorL As Double = MOD_3D_Project.GeneralInfo.ConvDX

        ' Unit system 1 converts stresses by 1/ConvDX^2; every other system uses ConvE.
        If MOD_3D_Project.GeneralInfo.UnitSystem = 1 Then
            conversionFactorP = 1 / (MOD_3D_Project.GeneralInfo.ConvDX ^ 2)
        Else
            conversionFactorP = MOD_3D_Project.GeneralInfo.ConvE
        End If

        Dim AreaBarre As Single = Along
        Dim nbarre As Single = Nlong


        'Concrete material used to model compression in the Concrete
        'In open ganga, I have defined a extended constructor, with fc and ec for the return branch

        Dim concPop As New concPopovic
        concPop.id = materialId
        'Provo a vedere se corrisponde l'analisi della mesh. rispetto a quella senza barre imbarcando tutto
        concPop.inputconcrete(ModMain.Concrete(ConcreteId).Fc * conversionFactorP, 0.002, ModMain.Concrete(ConcreteId).E * conversionFactorP)
        concPop.printmaterial(concPop.id)

        Dim concP2 As New concPopovic
        concP2.id = materialId + 1
        'Provo a vedere se corrisponde l'analisi della mesh. rispetto a quella senza barre imbarcando tutto
        concP2.inputconcrete(ModMain.Concrete(ConcreteId).Fc * conversionFactorP, 0.002, ModMain.Concrete(ConcreteId).E * conversionFactorP)
        concP2.printmaterial(concP2.id)


        Dim steelMat As New steel01
        steelMat.id = materialId + 2
        steelMat.inputsteel(ModMain.RebarSteel(SteelRebarId).Fc * conversionFactorP, ModMain.RebarSteel(SteelRebarId).E * conversionFactorP)
        steelMat.printmaterial(steelMat.id)

        Dim sec As New concreteCirc
        ' Geometry is passed in converted lengths: D and hc by ConvDX, and bar area by ConvDX^2.
        sec.inputConcreteCircular(concPop.id, concP2.id, steelMat.id, D * conversionFactorL, hc * conversionFactorL, nbarre, AreaBarre * conversionFactorL2, ModMain.Concrete(ConcreteId).E * conversionFactorP)

        Dim EA As Double

        If hasSteelBeams Then


            Dim nosb As Integer = PositionedBeams.Count

            For bten As Integer = 1 To nosb
                Dim beam As SteelBeamXml.SteelBeamSection = PositionedBeams(bten - 1).SteelSection
                'steel 
                Dim steelMatB As New steel01
                steelMatB.id = materialId + 2 + bten
                steelMatB.inputsteel(beam.Fy * conversionFactorP, beam.E * conversionFactorP)
                steelMatB.printmaterial(steelMatB.id)

                ' Type 0 is sent as an I-beam, 1 as a pipe, and 2 as a hollow shape with D for
                ' both sides. Other types still get a printed material but add no shape.
                If (beam.Type = 0) Then
                    sec.InputIbeam(steelMatB.id, beam.bf * conversionFactorL, beam.D * conversionFactorL, beam.tw * conversionFactorL, beam.tf * conversionFactorL, beam.E * conversionFactorP, beam.J * conversionFactorLL)
                ElseIf (beam.Type = 1) Then
                    sec.InputPipe(steelMatB.id, beam.D * conversionFactorL, beam.tP * conversionFactorL, beam.E * conversionFactorP)
                ElseIf (beam.Type = 2) Then
                    sec.InputHS(steelMatB.id, beam.D * conversionFactorL, beam.D * conversionFactorL, beam.tP * conversionFactorL, beam.E * conversionFactorP)
                End If

            Next
        End If

        ' EA starts at 0, so this sets it to the converted concrete modulus divided by 1.4, times
        ' pi*D^4/64 with D unconverted.
        EA += ModMain.Concrete(ConcreteId).E * conversionFactorP / 1.4# * ((Math.PI * D ^ 4) / 64)

        sec.PrintSection(sectionId, EA)
        OpenseesSectionid = sectionId
        sectionId = sectionId + 1
        ' For example, materialId 10 with two beams uses 10 to 14 and returns 15. The step
        ' includes PositionedBeams.Count even when hasSteelBeams is False.
        materialId = materialId + 3 + PositionedBeams.Count

    End Sub

    Public Sub adjustNumVertexes()

    End Sub
End Class
