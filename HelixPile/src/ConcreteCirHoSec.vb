''' <summary>
''' Models a hollow circular concrete pile section, which may also hold embedded steel members,
''' user-defined rebar layers and prestress. It gives the analysis its properties: transformed area
''' and inertia (steel scaled by Es/Ec), bearing areas, perimeter, mass and outer size.
''' ParametrizationConcreteSection copies the fields into SectionConcreteSection and must run again
''' after any field change; the constructor, cloneMe and ReadFromXML call it, and
''' ParametrizationFromConcreteSection copies the other way. ParametrizationConcreteDetailedSection
''' builds two SectionState objects, about angle 0 and π/2, and must run before GetChecks or
''' GetChecksYY. The class also builds the 32-point ring mesh used by the 3D view and writes
''' material and section definitions for the nonlinear model in GenerateSection.
''' </summary>
Friend Class ConcreteCirHoSec
    Inherits ParentSection
    ''' <summary>
    ''' Written to XML as the SectionType element and copied by cloneMe. ReadFromXML has no case for
    ''' it, so a loaded section keeps this initial value of 8.
    ''' </summary>
    Public SectionType As Integer = 8
    ' ConcreteSection.Type and render style as the twin ReinforcedConcreteSection sets them (7, 0).
    Private Enum ConcreteSectionType
        CirCularHollow = 7
    End Enum
    Private Enum GraphicsRendeing
        Flat = 0
    End Enum
    ''' <summary>
    ''' D is the outer diameter. hc is passed on as the centre coordinate of the longitudinal bar
    ''' ring, and hcClear as its clearance value. Lengths are in project units, and the drawing and
    ''' GenerateSection code scales them by CountryLookup.GeneralInfo.ConvDX.
    ''' </summary>
    Public D, D0, hc, hcClear As Single  'Thickness us D0: Internal Diameter (D0=0 is a circular solid section)
    Public ClearanceType As Integer
    ''' <summary>
    ''' Nlong is held as a Single and goes into RebarGroup.Position2 unchanged. Nbundle is read only
    ''' by DrawSection, apart from serialization and cloning.
    ''' </summary>
    Public Nlong, Along, Nbundle As Single 'Number of long. rebar and area of each long. rebar
    Public Atrans, Strans As Single 'rebar area and spacing for stirrups
    ''' <summary>
    ''' These hold values cached by the last call to getI, getA or getAbearing, and each call
    ''' overwrites them. Aeq therefore holds the plugged or unplugged bearing area if getAbearing
    ''' ran last. WriteToXML stores whatever is cached at that moment.
    ''' </summary>
    Public Ieq, Aeq As Single
    Public ConcreteId, SteelRebarId As Integer
    Public nameLong, nameTrans As String


    ''' <summary>
    ''' SectionConcreteSection is rebuilt from scratch by ParametrizationConcreteSection.
    ''' DetailedSection and the two YY members stay Nothing until
    ''' ParametrizationConcreteDetailedSection runs.
    ''' </summary>
    Friend SectionConcreteSection As ConcreteSection
    Friend DetailedSection As SectionAnalysis.SectionState
    Friend SectionConcreteSectionYY As ConcreteSection
    Friend DetailedSectionYY As SectionAnalysis.SectionState
    ''' <summary>
    ''' UserRebars is only consulted when this flag is True. Cloning and parametrization copy each
    ''' layer through copyReinforcmentLayer rather than sharing the list.
    ''' </summary>
    Public hasUserDefinedReinforcement As Boolean
    Public UserRebars As New List(Of ReinforcementLayer)
    ''' <summary>
    ''' PositionedBeams is only consulted when this flag is True. Each consumer walks it by
    ''' zero-based index, counting from 1 to Count.
    ''' </summary>
    Public hasSteelBeams As Boolean
    Public PositionedBeams As New List(Of PositionedSteelBeam)
    Public SectionGraphics As New GraphicsConcreteCircularHollow
    Public SideGraphics As New GraphicsConcreteCircularHollowSide
    Public PRS As New PrestressParameters

    ''' <summary>
    ''' Sets the default geometry: D 50, hc 5, 20 bars of MOD_Concrete.Rebars(3), and stirrups of
    ''' Rebars(1) at spacing 10. D0 is left at 0. The final call builds SectionConcreteSection, so
    ''' it is never Nothing after construction.
    ''' </summary>
    Public Sub New(name)
        Me.Name = name
        Me.ConcreteId = 0
        Me.nameLong = MOD_Concrete.Rebars(3).Name
        Me.nameTrans = MOD_Concrete.Rebars(1).Name
        Me.SteelRebarId = 0
        Me.D = 50.0
        Me.hc = 5.0
        Me.Nlong = 20.0
        Me.Along = MOD_Concrete.Rebars(3).SteelArea
        Me.Nbundle = 1.0
        Me.Atrans = MOD_Concrete.Rebars(1).SteelArea
        Me.Strans = 10.0
        Me.ParametrizationConcreteSection()
    End Sub

    ''' <summary>
    ''' Clamps both material indexes down to the upper bounds of the current material arrays, so
    ''' later lookups such as getE stay in range. Values are not raised when negative, and the
    ''' function returns nothing.
    ''' </summary>
    Public Overrides Function CheckMaterialIndexes()
        SteelRebarId = Math.Min(SteelRebarId, ModMain.RebarSteel.GetUpperBound(0))
        ConcreteId = Math.Min(ConcreteId, ModMain.Concrete.GetUpperBound(0))
    End Function
    Public Overrides Function getE()
        Return ModMain.Concrete(ConcreteId).E
    End Function
    Public Overrides Function getI(Optional ByVal percentage As Single = 1.0, Optional ByVal previousSectionId As Integer = 0, Optional ByVal isNonPrismatic As Boolean = False)
        ' Gross annulus inertia π(D⁴−D0⁴)/64. For example, D=50 and D0=30 give
        ' π·(6,250,000−810,000)/64 ≈ 267,035.
        Ieq = Math.PI * D ^ 4.0 / 64.0 - Math.PI * D0 ^ 4.0 / 64.0
        If hasSteelBeams Then
            Dim EbeamY, EbeamY2, Ebeam, Ac As Single
            Dim ICbeamY, IC2beamY2, IrotBeam As Single
            Dim Ec As Single = ModMain.Concrete(ConcreteId).E
            Dim nBeams As Integer = PositionedBeams.Count
            ' Every beam is added here, interior ones included, unlike getA. Each adds its inertia
            ' about the rotated axis, (Ixx+Iyy)/2 + (Ixx−Iyy)/2·cos2θ, plus the parallel-axis term
            ' A·CentroidY², all scaled by the modular ratio Ebeam/Ec.
            For iBeam = 1 To nBeams
                Ebeam = PositionedBeams(iBeam - 1).SteelSection.E
                ICbeamY = PositionedBeams(iBeam - 1).SteelSection.Ixx
                IC2beamY2 = PositionedBeams(iBeam - 1).SteelSection.Iyy
                ' Converts the rotation from degrees to radians. A rotation of 90 gives π/2, so
                ' cos2θ = −1 and the rotated inertia reduces to Iyy.
                IrotBeam = PositionedBeams(iBeam - 1).SteelSection.Rotation / 360 * Math.PI * 2.0
                Ac = PositionedBeams(iBeam - 1).SteelSection.A
                Ieq = Ieq + (Ebeam / Ec * ((ICbeamY + IC2beamY2) / 2 + (ICbeamY - IC2beamY2) / 2 * Math.Cos(2 * IrotBeam) + Ac * (PositionedBeams(iBeam - 1).CentroidY ^ 2.0)))
            Next
        End If
        Return Ieq
    End Function
    Public Overrides Function getA(Optional ByVal Isplugged As Boolean = False, Optional ByVal percentage As Single = 1.0, Optional ByVal previousSectionId As Integer = 0, Optional ByVal isNonPrismatic As Boolean = False)
        ' Annulus area π(D²−D0²)/4. With D=50 and D0=30 this is π·1600/4 ≈ 1256.6.
        Aeq = Math.PI * D ^ 2.0 / 4.0 - Math.PI * D0 ^ 2.0 / 4.0
        If hasSteelBeams Then
            Dim Ebeam, Ec, ACbeam As Single
            Ec = ModMain.Concrete(ConcreteId).E
            Dim nBeams As Integer = PositionedBeams.Count
            For ibeam = 1 To nBeams
                ' Only members with IsInterior False are added to the area, each as A·Ebeam/Ec.
                If PositionedBeams(ibeam - 1).IsInterior = False Then
                    Ebeam = PositionedBeams(ibeam - 1).SteelSection.E
                    Aeq = Aeq + (Ebeam / Ec * PositionedBeams(ibeam - 1).SteelSection.A)
                End If
            Next
        End If
        Return Aeq
    End Function
    Public Overrides Function getAbearing(Optional ByVal Isplugged As Boolean = False, Optional ByVal percentage As Single = 1.0, Optional ByVal previousSectionId As Integer = 0, Optional ByVal isNonPrismatic As Boolean = False)
        ' Bearing area is the concrete annulus, or the full disc πD²/4 when plugged. With D=50 and
        ' D0=30 that is about 1256.6 unplugged and 1963.5 plugged. Steel members are not added
        ' here.
        Aeq = Math.PI * D ^ 2.0 / 4.0 - Math.PI * D0 ^ 2.0 / 4.0
        If Isplugged = True Then
            Aeq = Math.PI * D ^ 2.0 / 4.0
        End If
        Return Aeq
    End Function
    ''' <summary>
    ''' Soil bearing is the inner disc πD0²/4 only when plugged, for example about 706.9 for D0=30,
    ''' and zero otherwise. A solid section with D0 = 0 also gives zero.
    ''' </summary>
    Public Overrides Function getAbearingSoil(Optional ByVal Isplugged As Boolean = False)
        If Isplugged Then
            Return Math.PI * D0 ^ 2 / 4.0
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Each getA and getI call recomputes and overwrites Aeq and Ieq. The same scaled inertia and
    ''' scaled outer dimension are supplied for both axes, which matches the circular symmetry. Mass
    ''' is scaled by scaleA, like the area.
    ''' </summary>
    Public Overrides Function getElasticSection(ByVal id As Object, ByVal scaleA As Object, ByVal scaleX As Object, ByVal scaleE As Object, ByVal scaleI As Object, Optional ByVal istapered As Object = False, Optional ByRef previoussectionid As Object = 0, Optional ByRef percentage As Object = 1)
        Dim Answer As New ElasticSection
        Answer.inputElastic(id, scaleA * getA(), scaleE * getE(), scaleI * getI(), scaleI * getI(), scaleA * getMass(), scaleX * getD(), scaleX * getD())
        Return Answer
    End Function
    ''' <summary>
    ''' Returns 0 as soon as any exterior steel member (IsInterior False) is found. It returns 1
    ''' when all members are interior or there are none.
    ''' </summary>
    Public Overrides Function getExternalMaterial()
        If hasSteelBeams Then
            Dim nBeams As Integer = PositionedBeams.Count
            For ibeam = 1 To nBeams
                If PositionedBeams(ibeam - 1).IsInterior = False Then
                    Return 0
                End If
            Next
            Return 1
        Else
            Return 1
        End If
    End Function
    Public Overrides Function getD(Optional ByVal percentage As Single = 1.0, Optional ByVal previousSectionId As Integer = 0, Optional ByVal isNonPrismatic As Boolean = False)
        Dim Answer As Single = D
        If hasSteelBeams Then
            Dim nBeams As Integer = PositionedBeams.Count
            For ibeam = 1 To nBeams
                If PositionedBeams(ibeam - 1).IsInterior = False AndAlso PositionedBeams(ibeam - 1).SteelSection.Type <> SteelBeamType.IBeam Then
                    Answer = Math.Max(Answer, PositionedBeams(ibeam - 1).SteelSection.D)
                End If
            Next
        End If
        Return Answer
    End Function
    Public Function getVolume(ByRef isPlugged) As Object
        Return getA()
    End Function
    ''' <summary>
    ''' Follows the same rule as getD: the larger of D and the D of any exterior non-I member.
    ''' </summary>
    Public Overrides Function getDside(Optional ByVal percentage As Single = 1.0, Optional ByVal previousSectionId As Integer = 0, Optional tampered As Boolean = False)
        Dim Answer As Single = D
        If hasSteelBeams Then
            Dim nBeams As Integer = PositionedBeams.Count
            For ibeam = 1 To nBeams
                If PositionedBeams(ibeam - 1).IsInterior = False AndAlso PositionedBeams(ibeam - 1).SteelSection.Type <> SteelBeamType.IBeam Then
                    Answer = Math.Max(Answer, PositionedBeams(ibeam - 1).SteelSection.D)
                End If
            Next
        End If
        Return Answer
    End Function
    ''' <summary>
    ''' Takes the larger of πD and each exterior non-I member's perimeter from steelBeamPerimeter.
    ''' The perimeters are compared by maximum and are not summed.
    ''' </summary>
    Public Overrides Function getPerimeter(Optional ByVal percentage As Single = 1.0, Optional ByVal previousSectionId As Integer = 0, Optional ByVal isNonPrismatic As Boolean = False)
        Dim Answer As Single = Math.PI * D
        If hasSteelBeams Then
            Dim nBeams As Integer = PositionedBeams.Count
            For ibeam = 1 To nBeams
                If PositionedBeams(ibeam - 1).IsInterior = False AndAlso PositionedBeams(ibeam - 1).SteelSection.Type <> SteelBeamType.IBeam Then
                    Answer = Math.Max(Answer, steelBeamPerimeter(PositionedBeams(ibeam - 1).SteelSection))
                End If
            Next
        End If
        Return Answer
    End Function
    ''' <summary>
    ''' The constructor first applies its defaults, and each one is then overwritten. Rebar layers
    ''' and beams are copied item by item, PRS.Copy writes into the new object's PRS, and the final
    ''' rebuild makes the clone's SectionConcreteSection match the copied fields. DetailedSection
    ''' and DetailedSectionYY are not copied, so the clone needs
    ''' ParametrizationConcreteDetailedSection before GetChecks.
    ''' </summary>
    Public Overrides Function cloneMe()
        Dim newSection As New ConcreteCirHoSec(Name)
        newSection.SectionType = SectionType
        newSection.D = D
        newSection.D0 = D0
        newSection.hc = hc
        newSection.hcClear = hcClear
        newSection.ClearanceType = ClearanceType
        newSection.Nlong = Nlong
        newSection.Along = Along
        newSection.Nbundle = Nbundle
        newSection.Atrans = Atrans
        newSection.Strans = Strans
        newSection.nameLong = nameLong
        newSection.nameTrans = nameTrans
        newSection.ConcreteId = ConcreteId
        newSection.SteelRebarId = SteelRebarId
        newSection.hasUserDefinedReinforcement = hasUserDefinedReinforcement
        If hasUserDefinedReinforcement Then
            For iReb = 1 To UserRebars.Count
                newSection.UserRebars.Add(copyReinforcmentLayer(UserRebars(iReb - 1)))
            Next
        End If
        newSection.hasSteelBeams = hasSteelBeams
        If hasSteelBeams Then
            For iSteel = 1 To PositionedBeams.Count
                newSection.PositionedBeams.Add(copyPositionedSteelBeam(PositionedBeams(iSteel - 1)))
            Next
        End If
        PRS.Copy(newSection.PRS)
        newSection.ParametrizationConcreteSection()
        Return newSection
    End Function
    ''' <summary>
    ''' Returns 0 for every argument.
    ''' </summary>
    Public Overrides Function getOmega(Optional ByRef tampered As Object = False, Optional ByRef previousSectionid As Object = 0, Optional ByRef Li As Object = 0)
        Return 0
    End Function
    ''' <summary>
    ''' Each bar diameter is taken from its area as √(4A/π), so Along = π gives diameter 2. Nbundle
    ''' is passed in two argument positions.
    ''' </summary>
    Public Overrides Sub DrawSection(ByRef illustration As PictureBox, ByRef graphics As System.Drawing.Graphics, Optional ByVal percentage As Single = 1.0, Optional previousSectionId As Integer = 0, Optional ByVal isNonPrismatic As Boolean = False)
        SectionGraphics.define(illustration, illustration.BackColor, 0)
        SectionGraphics.inputDrawdata(D, D0, hc, Nbundle, Nlong, Math.Sqrt(Along * 4 / Math.PI), Nbundle, PositionedBeams, hasSteelBeams, hasUserDefinedReinforcement, UserRebars, PRS)
        SectionGraphics.rendering(graphics)
    End Sub
    Public Overrides Sub DrawSide(ByRef illustration As PictureBox, ByRef graphics As Graphics, ByRef mybuffer As BufferedGraphics, ByVal Lall As Single, ByVal DL As Single, ByVal Li As Single, ByVal scaleX As Single, ByVal scaleY As Single, ByVal pointofAxis As Single, Optional ByVal isNonPrismatic As Boolean = False, Optional previousSectionId As Integer = 0)
        ' The side view is drawn from D alone, scaled to drawing units by ConvDX. Steel members do
        ' not widen it.
        SideGraphics.define(illustration, illustration.BackColor, True, mybuffer)
        SideGraphics.inputDrawdata(D * CountryLookup.GeneralInfo.ConvDX, Lall, DL, pointofAxis, Li, scaleX, scaleY)
        SideGraphics.draw()
    End Sub

    ''' <summary>
    ''' Element names must match the cases in ReadFromXML. Rebar layers and beams are written by
    ''' helper routines inside the same NonHelicalSection element, and only when their flags are
    ''' True. SectionType and UnitSystem are written but are not read back by ReadFromXML.
    ''' </summary>
    Public Sub WriteToXML(ByRef x As Xml.XmlWriter, ByRef ID As String)
        x.WriteStartElement("NonHelicalSection")
        x.WriteAttributeString("ID", ID)
        x.WriteElementString("SectionType", Me.SectionType)
        x.WriteElementString("UnitSystem", MOD_3D_Project.Project3D.GeneralInfo.UnitSystem)
        x.WriteElementString("Name", Me.Name)
        x.WriteElementString("D", Me.D)
        x.WriteElementString("D0", Me.D0)
        x.WriteElementString("hc", Me.hc)
        x.WriteElementString("Nlong", Me.Nlong)
        x.WriteElementString("Along", Me.Along)
        x.WriteElementString("Nbundle", Me.Nbundle)
        x.WriteElementString("Atrans", Me.Atrans)
        x.WriteElementString("Strans", Me.Strans)
        x.WriteElementString("Ieq", Me.Ieq)
        x.WriteElementString("Aeq", Me.Aeq)
        x.WriteElementString("ConcreteId", Me.ConcreteId)
        x.WriteElementString("SteelRebarId", Me.SteelRebarId)
        x.WriteElementString("nameLong", Me.nameLong)
        x.WriteElementString("nameTrans", Me.nameTrans)
        x.WriteElementString("ClearanceType", Me.ClearanceType)
        x.WriteElementString("hcClear", Me.hcClear)
        x.WriteElementString("hasUserDefinedReinforcement", Me.hasUserDefinedReinforcement)
        If hasUserDefinedReinforcement Then
            For ireb = 1 To UserRebars.Count
                WriteReinforcementLayerXML(x, ID, UserRebars(ireb - 1))
            Next
        End If
        x.WriteElementString("hasSteelBeams", Me.hasSteelBeams)
        If hasSteelBeams Then
            For ibeam = 1 To PositionedBeams.Count
                WritePositionedSteelBeamXML(PositionedBeams(ibeam - 1), x, ID)
            Next
        End If
        Me.PRS.WriteXML(x, "PRS")
        x.WriteEndElement()
    End Sub
    Public Sub ReadFromXML(ByRef xL As Xml.XmlNode)
        ' Each child is dispatched by LocalName, and names not listed are skipped. Numeric fields
        ' take InnerText through Visual Basic's implicit string conversion. Beam and layer
        ' elements append to the existing lists without clearing them, so each repeated element
        ' adds one entry.
        For Each x As Xml.XmlNode In xL.ChildNodes
            Select Case x.LocalName
                Case "Name" : Name = x.InnerText
                Case "D" : D = x.InnerText
                Case "D0" : D0 = x.InnerText
                Case "hc" : hc = x.InnerText
                Case "Nlong" : Nlong = x.InnerText
                Case "Along" : Along = x.InnerText
                Case "Nbundle" : Nbundle = x.InnerText
                Case "Atrans" : Atrans = x.InnerText
                Case "Strans" : Strans = x.InnerText
                Case "Ieq" : Ieq = x.InnerText
                Case "Aeq" : Aeq = x.InnerText
                Case "ConcreteId" : ConcreteId = x.InnerText
                Case "SteelRebarId" : SteelRebarId = x.InnerText
                Case "nameLong" : nameLong = x.InnerText
                Case "nameTrans" : nameTrans = x.InnerText
                Case "ClearanceType" : ClearanceType = x.InnerText
                Case "hcClear" : hcClear = x.InnerText
                Case "hasSteelBeams" : hasSteelBeams = x.InnerText
                Case "PositionedSteelBeam"
                    PositionedBeams.Add(New PositionedSteelBeam)
                    ReadPositionedSteelBeamXML(PositionedBeams(PositionedBeams.Count - 1), x)
                Case "hasUserDefinedReinforcement" : hasUserDefinedReinforcement = x.InnerText
                Case "ReinforcementLayer"
                    UserRebars.Add(New ReinforcementLayer)
                    ReadReinforcementLayerXML(x, UserRebars(UserRebars.Count - 1))
                Case "PrestressParameters" : PRS.ReadXML(x.ChildNodes)
            End Select
        Next
        ' Rebuilds the ConcreteSection so it reflects the values just loaded.
        Me.ParametrizationConcreteSection()
    End Sub
    ''' <summary>
    ''' Creates a new ConcreteSection on every call, so the SteelBeams and UserRebars lists copied
    ''' below start empty and do not pile up across calls. Type gets the hollow-circular value 7
    ''' from the private enum.
    ''' </summary>
    Public Sub ParametrizationConcreteSection()
        SectionConcreteSection = New ConcreteSection(1)
        SectionConcreteSection.Name = Name
        SectionConcreteSection.Type = ConcreteSectionType.CirCularHollow
        SectionConcreteSection.ConcMatIndex = ConcreteId
        SectionConcreteSection.RebarMatIndex = SteelRebarId
        SectionConcreteSection.Height = D
        SectionConcreteSection.Dinside = D0
        SectionConcreteSection.RStop(0).CentreCoord = hc
        ' Shrinks RStop to one group and replaces it with a new RebarGroup, so only the ring
        ' defined by the fields below remains.
        ReDim SectionConcreteSection.RStop(0)
        SectionConcreteSection.RStop(0) = New SectionModule.RebarGroup
        ' Bar diameter is derived from the bar area as √(4A/π). Along = 3.14 gives about 2.0.
        SectionConcreteSection.RStop(0).Bar.Diameter = Math.Sqrt(4 * Along / Math.PI)
        SectionConcreteSection.RStop(0).Bar.Name = nameLong
        SectionConcreteSection.RStop(0).Bar.SteelArea = Along
        SectionConcreteSection.RStop(0).Position2 = Nlong
        SectionConcreteSection.RStop(0).CentreCoord = hc
        SectionConcreteSection.RStop(0).Cclear = hcClear
        SectionConcreteSection.ClearanceType = ClearanceType

        ' RSbot(0) receives the same bar, count and centre coordinate as RStop(0), so both groups
        ' describe the one ring of bars.
        SectionConcreteSection.RSbot(0).Bar.Diameter = Math.Sqrt(4 * Along / Math.PI)
        SectionConcreteSection.RSbot(0).Bar.Name = nameLong
        SectionConcreteSection.RSbot(0).Bar.SteelArea = Along
        SectionConcreteSection.RSbot(0).Position2 = Nlong
        SectionConcreteSection.RSbot(0).CentreCoord = hc

        ' Stirrup diameter is derived from Atrans the same way. Strans is not passed to the
        ' ConcreteSection.
        SectionConcreteSection.ShearRebar.SteelArea = Atrans
        SectionConcreteSection.ShearRebar.Name = nameTrans
        SectionConcreteSection.ShearRebar.Diameter = Math.Sqrt(4 * Atrans / Math.PI)

        SectionConcreteSection.UseUserRebars = hasUserDefinedReinforcement
        If hasUserDefinedReinforcement Then
            SectionConcreteSection.UserRebars.Clear()
            For iReb = 1 To UserRebars.Count
                SectionConcreteSection.UserRebars.Add(copyReinforcmentLayer(UserRebars(iReb - 1)))
            Next
        End If

        SectionConcreteSection.HasSteelBeams = hasSteelBeams

        If hasSteelBeams Then
            For iSteel = 1 To PositionedBeams.Count
                SectionConcreteSection.SteelBeams.Add(copyPositionedSteelBeam(PositionedBeams(iSteel - 1)))
            Next
        End If
        ' Copies the prestress settings into the section used for the strength analysis.
        PRS.Copy(SectionConcreteSection.Prestress)

    End Sub
    ''' <summary>
    ''' This is the inverse of ParametrizationConcreteSection, but it reads bar data from RStop(0)
    ''' only. Strans, Nbundle and SectionType keep their current values. Both lists are cleared
    ''' before being refilled, so repeated calls add no duplicates, and lists that are Nothing on
    ''' the source leave them empty.
    ''' </summary>
    Friend Sub ParametrizationFromConcreteSection(ByRef concretesection As ConcreteSection)
        Name = concretesection.Name
        D = concretesection.Height
        D0 = concretesection.Dinside
        hc = concretesection.RStop(0).CentreCoord
        Along = concretesection.RStop(0).Bar.SteelArea
        Nlong = concretesection.RStop(0).Position2
        nameLong = concretesection.RStop(0).Bar.Name
        Atrans = concretesection.ShearRebar.SteelArea
        nameTrans = concretesection.ShearRebar.Name
        ConcreteId = concretesection.ConcMatIndex
        SteelRebarId = concretesection.RebarMatIndex
        hcClear = concretesection.RStop(0).Cclear
        ClearanceType = concretesection.ClearanceType
        UserRebars.Clear()
        hasUserDefinedReinforcement = concretesection.UseUserRebars
        If hasUserDefinedReinforcement Then
            If concretesection.UserRebars IsNot Nothing Then
                For iReb = 1 To concretesection.UserRebars.Count
                    UserRebars.Add(copyReinforcmentLayer(concretesection.UserRebars(iReb - 1)))
                Next
            End If
        End If
        PositionedBeams.Clear()
        hasSteelBeams = concretesection.HasSteelBeams
        If hasSteelBeams Then
            If concretesection.SteelBeams IsNot Nothing Then
                For iSteel = 1 To concretesection.SteelBeams.Count
                    PositionedBeams.Add(copyPositionedSteelBeam(concretesection.SteelBeams(iSteel - 1)))
                Next
            End If
        End If
        concretesection.Prestress.Copy(PRS)
    End Sub
    ''' <summary>
    ''' Requires SectionConcreteSection to exist. The order matters: material strengths come first,
    ''' then design strengths for the chosen code, then the section state about angle 0, and finally
    ''' its envelope. The same phiMAT is used for both axes.
    ''' </summary>
    Public Sub ParametrizationConcreteDetailedSection(ByVal ConcCodeIndex)
        DetailedSection = New SectionAnalysis.SectionState
        SectionConcreteSection.SetFcFy(ModMain.Concrete, ModMain.RebarSteel)
        SectionConcreteSection.Pass_Fcd_Fyd(ConcreteCodes(ConcCodeIndex))
        DetailedSection.SetFromConcreteSection(SectionConcreteSection, 0, True, True, True, 0, True, 2, ModMain.Concrete, ModMain.RebarSteel, MOD_3D_Project.Project3D.GeneralInfo)
        Dim phiMAT = GFRP_DesignCode.Return_PHI_MAT(True, True)
        DetailedSection.GenerateEnvelope(ModMain.RebarSteel, ModMain.Concrete, SectionConcreteSection, ConcreteCodes(ConcCodeIndex), phiMAT, MOD_3D_Project.Project3D.GeneralInfo)

        ' A second ConcreteSection is filled by Copy and given its own strength setup. The YY
        ' state and envelope are then built about an axis rotated by π/2 radians.
        SectionConcreteSectionYY = New ConcreteSection(1)
        SectionConcreteSection.Copy(SectionConcreteSectionYY)
        SectionConcreteSectionYY.SetFcFy(ModMain.Concrete, ModMain.RebarSteel)
        SectionConcreteSectionYY.Pass_Fcd_Fyd(ConcreteCodes(ConcCodeIndex))

        DetailedSectionYY = New SectionAnalysis.SectionState
        DetailedSectionYY.SetFromConcreteSection(SectionConcreteSectionYY, Math.PI / 2.0, True, True, True, 0, True, 2, ModMain.Concrete, ModMain.RebarSteel, MOD_3D_Project.Project3D.GeneralInfo)
        DetailedSectionYY.GenerateEnvelope(ModMain.RebarSteel, ModMain.Concrete, SectionConcreteSectionYY, ConcreteCodes(ConcCodeIndex), phiMAT, MOD_3D_Project.Project3D.GeneralInfo, , True, Math.PI / 2.0)

    End Sub
    ''' <summary>
    ''' Needs DetailedSection from ParametrizationConcreteDetailedSection. Passes a one-element
    ''' ConcreteCheckResults array to Calculate_CombinedSTRChecks and returns that array.
    ''' </summary>
    Public Function GetChecks(ByVal Myl, ByVal Fstr1)
        Dim myKatsa(0) As ConcreteCheckResults
        DetailedSection.Calculate_CombinedSTRChecks(Myl, myKatsa, Fstr1, True)
        Return myKatsa
    End Function
    ''' <summary>
    ''' Works like GetChecks but uses the state built about the π/2 axis.
    ''' </summary>
    Public Function GetChecksYY(ByVal Myl, ByVal Fstr1)
        Dim myKatsa(0) As ConcreteCheckResults
        DetailedSectionYY.Calculate_CombinedSTRChecks(Myl, myKatsa, Fstr1, True)
        Return myKatsa
    End Function

    ''' <summary>
    ''' Refreshes fc and fy from the current material tables before handing out the section.
    ''' </summary>
    Public Function getConcreteSection()
        SectionConcreteSection.SetFcFy(ModMain.Concrete, ModMain.RebarSteel)
        Return SectionConcreteSection
    End Function
    Public Function getDetailedSection()
        Return Me.DetailedSection
    End Function
    Public Function getDetailedSectionYY()
        Return Me.DetailedSectionYY
    End Function
    ''' <summary>
    ''' The order is required. Units are converted inside SectionConcreteSection first, then the
    ''' converted values are copied back into this object's fields.
    ''' </summary>
    Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
        Me.SectionConcreteSection.ModifyUnits(U, DoRound)
        ParametrizationFromConcreteSection(SectionConcreteSection)
    End Sub
    ''' <summary>
    ''' Type 0 to 3 select the caption, shape, dimension heading or dimension text. Any other value
    ''' returns Nothing. For D=50 and D0=30, type 3 gives "Dout=50…, Din=30…" followed by the length
    ''' unit, plus the reinforcement ratio to two decimals when it is above zero.
    ''' </summary>
    Public Function quickSummary(Type As Integer)
        Dim Summary As String
        If Type = 0 Then
            Summary = " Section "
        ElseIf Type = 1 Then
            If hasSteelBeams And PositionedBeams.Count > 0 Then
                Dim descSteel As String = ""
                For iStl = 1 To PositionedBeams.Count
                    descSteel = descSteel & ", " & PositionedBeams(iStl - 1).SteelSection.DES
                Next
                Summary = "Composite Hollow Circular Concrete"
            Else
                Summary = "Hollow Circular Concrete"
            End If
        ElseIf Type = 2 Then
            Summary = "Section Dimensions"
        ElseIf Type = 3 Then
            Summary = "Dout=" & D & CountryLookup.GeneralInfo.UnitD & ", Din=" & D0 & CountryLookup.GeneralInfo.UnitD
            If SectionConcreteSection IsNot Nothing Then
                Dim rPerc = SectionConcreteSection.ReturnReinforcementPercent
                If rPerc > 0 Then
                    Summary = Summary & ", " & GREEK_R & "= " & Math.Round(rPerc, 2) & "%"
                End If
            End If
        End If
        Return Summary
    End Function

    ''' <summary>
    ''' Returns three label and value rows: shape, dimensions and reinforcement. Composite sections
    ''' list each steel member's DES after "with". The reinforcement ratio is appended only when it
    ''' is positive.
    ''' </summary>
    Public Overrides Function getSectionDescription(Optional ByVal istampered As Boolean = False, Optional ByRef D2 As Single = 0.0, Optional ByRef Tp2 As Single = 0.0)
        Dim Answer(2, 1) As String
        Answer(0, 0) = "Shape"
        If hasSteelBeams And PositionedBeams.Count > 0 Then
            Dim descSteel As String = ""
            For iStl = 1 To PositionedBeams.Count
                descSteel = descSteel & ", " & PositionedBeams(iStl - 1).SteelSection.DES
            Next
            Answer(0, 1) = "Composite Hollow Circular Concrete section with" & descSteel
        Else
            Answer(0, 1) = "Hollow Circular Concrete section"
        End If

        Answer(1, 0) = "Section Dimensions"
        Answer(1, 1) = "Dout=" & D & CountryLookup.GeneralInfo.UnitD & ", Din=" & D0 & CountryLookup.GeneralInfo.UnitD

        Answer(2, 0) = "Section Reinforcement"
        If Not hasUserDefinedReinforcement Then
            Answer(2, 1) = Nlong & " " & nameLong
        Else
            Answer(2, 1) = "User Def."
        End If

        If SectionConcreteSection IsNot Nothing Then
            Dim rPerc = SectionConcreteSection.ReturnReinforcementPercent
            If rPerc > 0 Then
                Answer(2, 1) = Answer(2, 1) & ", " & GREEK_R & " = " & Math.Round(rPerc, 2) & "%"
            End If
        End If
        Return Answer
    End Function


    ''' <summary>
    ''' vertexId is the index of this section's first vertex in the shared vertex buffer. Side faces
    ''' and side wires are only produced when connectWithPrevious is True, because they refer to the
    ''' 64 vertices placed just before this section.
    ''' </summary>
    Public Function DrawSection3D(xc, yc, zc, vertexId, connectWithPrevious, thetax, thetay, thetaz, wireOffset, Optional color = 0)
        Dim Answer As New SectionGraphicsStorage
        Answer.Sectionvertices = SectionVertices(xc, yc, zc, thetax, thetay, thetaz)
        Answer.Wirevertices = SectionWireVertices(xc, yc, zc, thetax, thetay, thetaz, wireOffset)
        Answer.Sectionindices = SectionIndices(vertexId)
        Answer.Sectioncolors = SectionColors(color)
        Answer.Wireindices = WireIndices(vertexId)
        Answer.Wirecolors = WireColors()
        If connectWithPrevious Then
            Answer.SideIndices = SideIndices(vertexId)
            Answer.WireSideIndices = WireSideIndices(vertexId)
        End If
        Answer.renderingstyle = GraphicsRendeing.Flat
        Return Answer
    End Function
    ''' <summary>
    ''' These are the array sizes used below: 64 vertices × 3 coordinates = 192, 32 quads × 4 = 128,
    ''' 64 side quads × 4 = 256, 64 line ends × 2 = 128, and 32 side line ends × 2 = 64.
    ''' </summary>
    Public numVertex As Integer = 192
    Public numIndices As Integer = 128
    Public numSideNdices As Integer = 256
    Public numWireIndices As Integer = 128
    Public numWireSideIndices As Integer = 64
    ''' <summary>
    ''' The outer ring fills entries 0–95 and the inner ring fills 96–191, with 32 points each at
    ''' angle i/32·2π for i = 1 to 32. The first point is therefore at 11.25° and the last at 360°.
    ''' All points lie in the plane z = zc before rotation.
    ''' </summary>
    Public Function SectionVertices(xc, yc, zc, thetax, thetay, thetaz)
        Dim Answer(191) As Single
        Dim D1 = D * CountryLookup.GeneralInfo.ConvDX
        Dim D2 = D0 * CountryLookup.GeneralInfo.ConvDX
        For iVertexs = 1 To 32
            Answer(3 * (iVertexs - 1)) = xc + D1 / 2 * Math.Cos(iVertexs / 32 * 2 * Math.PI)
            Answer(3 * (iVertexs - 1) + 1) = yc + D1 / 2 * Math.Sin(iVertexs / 32 * 2 * Math.PI)
            Answer(3 * (iVertexs - 1) + 2) = zc
        Next
        For iVertexs = 1 To 32
            Answer(3 * (iVertexs - 1) + 96) = xc + D2 / 2 * Math.Cos(iVertexs / 32 * 2 * Math.PI)
            Answer(3 * (iVertexs - 1) + 1 + 96) = yc + D2 / 2 * Math.Sin(iVertexs / 32 * 2 * Math.PI)
            Answer(3 * (iVertexs - 1) + 2 + 96) = zc
        Next
        ' Runs 192/3 = 64 times, rotating each vertex in place about the section centre.
        For iData As Double = 1 To Answer.Count / 3
            Call rotatePoint(Answer(3 * (iData - 1)), Answer(3 * (iData - 1) + 1), Answer(3 * (iData - 1) + 2), xc, yc, zc, thetax, thetay, thetaz)
        Next
        Return Answer
    End Function
    ''' <summary>
    ''' Each quad joins outer points i and i+1 to inner points i+1 and i. For vertexId=100 and i=0
    ''' that is 100, 101, 133, 132. The last quad closes the ring as 131, 100, 132, 163.
    ''' </summary>
    Public Function SectionIndices(ByVal vertexId)
        Dim Answer(127) As Integer
        For iIndices = 0 To 30
            Answer(4 * iIndices) = vertexId + iIndices
            Answer(4 * iIndices + 1) = vertexId + iIndices + 1
            Answer(4 * iIndices + 2) = vertexId + 32 + iIndices + 1
            Answer(4 * iIndices + 3) = vertexId + 32 + iIndices
        Next
        Dim s As Integer = 31
        Answer(4 * s) = vertexId + s
        Answer(4 * s + 1) = vertexId
        Answer(4 * s + 2) = vertexId + 32
        Answer(4 * s + 3) = vertexId + 32 + s
        Return Answer
    End Function
    ''' <summary>
    ''' All three colour components get the same value, so every vertex is grey, and both rings
    ''' share one shading pattern. With color 0 at i=16, 0.6627 + sin(16π/33)·0.23 ≈ 0.892. The
    ''' other branch ranges about 0.7 ± 0.15.
    ''' </summary>
    Public Function SectionColors(ByVal color)
        Dim Answer(191) As Single
        If color = 0 Then
            For iVertexs = 1 To 32
                Answer(3 * iVertexs - 3) = 0.6627450980392157 + Math.Sin(iVertexs * Math.PI / 33) * 0.23
                Answer(3 * iVertexs - 2) = 0.6627450980392157 + Math.Sin(iVertexs * Math.PI / 33) * 0.23
                Answer(3 * iVertexs - 1) = 0.6627450980392157 + Math.Sin(iVertexs * Math.PI / 33) * 0.23
            Next
            For iVertexs = 1 To 32
                Answer(3 * iVertexs - 3 + 96) = 0.6627450980392157 + Math.Sin(iVertexs * Math.PI / 33) * 0.23
                Answer(3 * iVertexs - 2 + 96) = 0.6627450980392157 + Math.Sin(iVertexs * Math.PI / 33) * 0.23
                Answer(3 * iVertexs - 1 + 96) = 0.6627450980392157 + Math.Sin(iVertexs * Math.PI / 33) * 0.23
            Next
        Else
            For iVertexs = 1 To 32
                Answer(3 * iVertexs - 3) = 0.7 - Math.Cos(iVertexs * 2 * Math.PI / 33) * 0.15
                Answer(3 * iVertexs - 2) = 0.7 - Math.Cos(iVertexs * 2 * Math.PI / 33) * 0.15
                Answer(3 * iVertexs - 1) = 0.7 - Math.Cos(iVertexs * 2 * Math.PI / 33) * 0.15
            Next
            For iVertexs = 1 To 32
                Answer(3 * iVertexs - 3 + 96) = 0.7 - Math.Cos(iVertexs * 2 * Math.PI / 33) * 0.15
                Answer(3 * iVertexs - 2 + 96) = 0.7 - Math.Cos(iVertexs * 2 * Math.PI / 33) * 0.15
                Answer(3 * iVertexs - 1 + 96) = 0.7 - Math.Cos(iVertexs * 2 * Math.PI / 33) * 0.15
            Next
        End If
        Return Answer
    End Function
    ''' <summary>
    ''' The shift of 64 equals the vertices per section, so vertexId−64 addresses the matching
    ''' vertex of the previous section. Each step emits an outer-wall quad and an inner-wall quad.
    ''' For vertexId=164 and i=0 the outer quad is 164, 165, 101, 100.
    ''' </summary>
    Public Function SideIndices(ByVal vertexId)
        Dim Answer(255) As Integer
        Dim shift As Integer = 64
        For iIndices = 0 To 30
            Answer(8 * iIndices) = vertexId + iIndices
            Answer(8 * iIndices + 1) = vertexId + iIndices + 1
            Answer(8 * iIndices + 2) = vertexId + iIndices + 1 - shift
            Answer(8 * iIndices + 3) = vertexId + iIndices - shift
            Answer(8 * iIndices + 4) = vertexId + 32 + iIndices
            Answer(8 * iIndices + 5) = vertexId + 32 + iIndices + 1
            Answer(8 * iIndices + 6) = vertexId + 32 + iIndices + 1 - shift
            Answer(8 * iIndices + 7) = vertexId + 32 + iIndices - shift
        Next
        Dim s As Integer = 31
        Answer(8 * s) = vertexId + s
        Answer(8 * s + 1) = vertexId
        Answer(8 * s + 2) = vertexId - shift
        Answer(8 * s + 3) = vertexId + s - shift
        Answer(8 * s + 4) = vertexId + 32 + s
        Answer(8 * s + 5) = vertexId + 32
        Answer(8 * s + 6) = vertexId + 32 - shift
        Answer(8 * s + 7) = vertexId + 32 + s - shift
        Return Answer
    End Function

    ''' <summary>
    ''' Produces the same 64 points in the same order as SectionVertices, so the wire indices line
    ''' up with it.
    ''' </summary>
    Public Function SectionWireVertices(xc, yc, zc, thetax, thetay, thetaz, offset)
        Dim Answer(191) As Single
        Dim D1 = D * CountryLookup.GeneralInfo.ConvDX
        Dim D2 = D0 * CountryLookup.GeneralInfo.ConvDX
        For iVertexs = 1 To 32
            Answer(3 * (iVertexs - 1)) = xc + D1 / 2 * Math.Cos(iVertexs / 32 * 2 * Math.PI)
            Answer(3 * (iVertexs - 1) + 1) = yc + D1 / 2 * Math.Sin(iVertexs / 32 * 2 * Math.PI)
            Answer(3 * (iVertexs - 1) + 2) = zc
        Next
        For iVertexs = 1 To 32
            Answer(3 * (iVertexs - 1) + 96) = xc + D2 / 2 * Math.Cos(iVertexs / 32 * 2 * Math.PI)
            Answer(3 * (iVertexs - 1) + 1 + 96) = yc + D2 / 2 * Math.Sin(iVertexs / 32 * 2 * Math.PI)
            Answer(3 * (iVertexs - 1) + 2 + 96) = zc
        Next
        For iData As Double = 1 To Answer.Count / 3
            Call rotatePoint(Answer(3 * (iData - 1)), Answer(3 * (iData - 1) + 1), Answer(3 * (iData - 1) + 2), xc, yc, zc, thetax, thetay, thetaz)
        Next
        Return Answer
    End Function
    ''' <summary>
    ''' Each step emits two line segments, outer i to i+1 and inner i to i+1. The last pair closes
    ''' both rings back to their first points.
    ''' </summary>
    Public Function WireIndices(ByVal vertexId)
        Dim Answer(127) As Integer
        For iIndices = 0 To 30
            Answer(4 * iIndices) = vertexId + iIndices
            Answer(4 * iIndices + 1) = vertexId + iIndices + 1
            Answer(4 * iIndices + 2) = vertexId + 32 + iIndices
            Answer(4 * iIndices + 3) = vertexId + 32 + iIndices + 1
        Next
        Dim s As Integer = 31
        Answer(4 * s) = vertexId + s
        Answer(4 * s + 1) = vertexId
        Answer(4 * s + 2) = vertexId + 32 + s
        Answer(4 * s + 3) = vertexId + 32
        Return Answer
    End Function
    ''' <summary>
    ''' Every component stays 0, so all wire vertices are black.
    ''' </summary>
    Public Function WireColors()
        Dim Answer(191) As Single
        Return Answer
    End Function
    ''' <summary>
    ''' Gives 31 segments between consecutive outer-ring vertices, plus a closing segment between 0
    ''' and 31, for 64 entries in all.
    ''' </summary>
    Public Function WireSideIndices(ByVal vertexId)
        Dim Answer(63) As Integer
        For i = 1 To 31
            Answer(2 * (i - 1)) = vertexId + (i - 1)
            Answer(2 * (i - 1) + 1) = vertexId + i
        Next
        Answer(62) = vertexId + 0
        Answer(63) = vertexId + 31
        Return Answer
    End Function
    ''' <summary>
    ''' Moves the point to the centre, rotates it about z, then x, then y, and moves it back. Angles
    ''' are in radians. Because rotations do not commute, changing this order changes the result.
    ''' Zero angles are skipped.
    ''' </summary>
    Public Sub rotatePoint(ByRef x, ByRef y, ByRef z, ByVal xc, ByVal yc, ByVal zc, ByVal thetax, ByVal thetay, ByVal thetaz)
        Dim ynew, xnew, znew As Single
        x = x - xc
        y = y - yc
        z = z - zc
        If thetaz <> 0 Then
            xnew = x * Math.Cos(thetaz) - y * Math.Sin(thetaz)
            ynew = x * Math.Sin(thetaz) + y * Math.Cos(thetaz)
            x = xnew
            y = ynew
        End If
        If thetax <> 0 Then
            ynew = y * Math.Cos(thetax) - z * Math.Sin(thetax)
            znew = y * Math.Sin(thetax) + z * Math.Cos(thetax)
            z = znew
            y = ynew
        End If
        If thetay <> 0 Then
            znew = z * Math.Cos(thetay) - x * Math.Sin(thetay)
            xnew = z * Math.Sin(thetay) + x * Math.Cos(thetay)
            x = xnew
            z = znew
        End If
        x = x + xc
        y = y + yc
        z = z + zc
    End Sub
    Public Sub adjustNumVertexes()
    End Sub
    ''' <summary>
    ''' Adds annulus area times the concrete g to the steel g times A for every beam, interior ones
    ''' included. The sum is divided by Water.Height times ConvG taken from the first design
    ''' section.
    ''' </summary>
    Public Function getMass()
        Dim Answer As Double = Math.PI * (D ^ 2 - D0 ^ 2) / 4 * ModMain.Concrete(ConcreteId).g
        If hasSteelBeams Then
            Dim nBeams As Integer = PositionedBeams.Count
            For iBeam = 1 To nBeams
                Answer = Answer + CountryLookup.Steel(0).g * PositionedBeams(iBeam - 1).SteelSection.A
            Next
        End If
        Return Answer / (MOD_3D_Project.Project3D.DesignSections(0).Water.Height * MOD_3D_Project.Project3D.DesignSections(0).ProjectInfo.ConvG)
    End Function
    ''' <summary>
    ''' Material ids follow this layout: materialId and materialId+1 for two identical Popovics
    ''' concrete materials (strain 0.002), materialId+2 for rebar steel, and materialId+2+i for beam
    ''' i. For materialId=10 with 2 beams the ids are 10 to 14, and materialId returns as 15.
    ''' sectionId advances by 1.
    ''' </summary>
    Public Sub GenerateSection(ByRef sectionId As Integer, ByRef materialId As Integer)
        Dim conv4 = CountryLookup.GeneralInfo.ConvDX ^ 4.0
        Dim conv2 = CountryLookup.GeneralInfo.ConvDX ^ 2.0
        Dim convL = CountryLookup.GeneralInfo.ConvDX
        Dim convE As Double
        ' With unit system 1, stresses are scaled by 1/ConvDX². Otherwise they use ConvE.
        If CountryLookup.GeneralInfo.UnitSystem = 1 Then
            convE = 1.0 / (CountryLookup.GeneralInfo.ConvDX ^ 2.0)
        Else
            convE = CountryLookup.GeneralInfo.ConvE
        End If
        Dim conveC As Double = convE
        Dim longBarArea As Single = Along
        Dim longBarNum As Single = Nlong
        ' thicknessReal carries D0, the inner diameter, into the section geometry and into the My
        ' term below.
        Dim thicknessReal As Single = D0

        Dim matUConcrete As New concPopovic
        matUConcrete.id = materialId
        matUConcrete.inputconcrete((ModMain.Concrete(ConcreteId).Fc) * conveC, 0.002, ModMain.Concrete(ConcreteId).E * convE)
        matUConcrete.printmaterial(matUConcrete.id)

        Dim matTConcrete As New concPopovic
        matTConcrete.id = materialId + 1
        matTConcrete.inputconcrete((ModMain.Concrete(ConcreteId).Fc) * conveC, 0.002, ModMain.Concrete(ConcreteId).E * convE)
        matTConcrete.printmaterial(matTConcrete.id)

        Dim matSteel As New steel01
        matSteel.id = materialId + 2
        ' The rebar steel's Fc field supplies the steel strength input.
        matSteel.inputsteel((ModMain.RebarSteel(SteelRebarId).Fc) * conveC, (ModMain.RebarSteel(SteelRebarId).E) * convE)
        matSteel.printmaterial(matSteel.id)

        Dim concreteCirculaHollow As New ConcreteCirHollow
        concreteCirculaHollow.inputConcreteCircularHollow(matUConcrete.id, matTConcrete.id, matSteel.id, thicknessReal * convL, D * convL, hc * convL, longBarNum, longBarArea * conv2, ModMain.Concrete(ConcreteId).E * convE)

        If hasSteelBeams Then
            For iSection = 1 To PositionedBeams.Count
                Dim beam = PositionedBeams(iSection - 1).SteelSection
                Dim matIBeam = New steel01
                matIBeam.id = materialId + 2 + iSection
                matIBeam.inputsteel(beam.Fy * conveC, beam.E * convE)
                matIBeam.printmaterial(matIBeam.id)
                ' Only I, pipe and square hollow members get a shape. Any other type still has its
                ' steel material printed. A square hollow member passes D as both width and depth.
                If beam.Type = SteelBeamType.IBeam Then
                    concreteCirculaHollow.InputIbeam(matIBeam.id, beam.bf * convL, beam.D * convL, beam.tw * convL, beam.tf * convL, beam.E * convE, beam.J * conv4)
                ElseIf beam.Type = SteelBeamType.Pipe Then
                    concreteCirculaHollow.InputPipe(matIBeam.id, beam.D * convL, beam.tP * convL, beam.E * convE)
                ElseIf beam.Type = SteelBeamType.HsSection Then
                    concreteCirculaHollow.InputHS(matIBeam.id, beam.D * convL, beam.D * convL, beam.tP * convL, beam.E * convE)
                End If
            Next
        End If
        ' The elastic stiffness of the annulus, E·π(D⁴−D0⁴)/64, is divided by 1.4 and passed to
        ' PrintSection.
        Dim My = ModMain.Concrete(ConcreteId).E * convE / 1.4 * (Math.PI * (D ^ 4.0) / 64.0 - Math.PI * (thicknessReal ^ 4.0) / 64.0)

        concreteCirculaHollow.PrintSection(sectionId, My)
        ' Records the id this section was printed under, before sectionId moves on to the next
        ' free value.
        OpenseesSectionid = sectionId
        sectionId = sectionId + 1
        materialId = materialId + 3 + PositionedBeams.Count
    End Sub
    ''' <summary>Steel member shapes of SteelBeamSection.Type (0 I section, 1 pipe, as the section readers set them; 4 square hollow, as sType.SHS)</summary>
    Private Enum SteelBeamType
        IBeam = 0
        Pipe = 1
        HsSection = 4
    End Enum
End Class
