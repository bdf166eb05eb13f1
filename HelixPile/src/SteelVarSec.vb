Imports System.Math
Imports System.Windows.Forms
Imports Elegant.Ui
Imports System.Xml
Imports HelixPile.MOD_3D_Project
Imports netDxf.Tables

''' <summary>
''' Areas here are transformed to steel by the ratio of concrete E to steel E, so getE returns the
''' steel modulus that pairs with getA.
''' </summary>
Class SteelVarSec
    Inherits ParentSection
    ''' <summary>
    ''' Grouting diameter. The code treats zero or less as no grout in the area checks, and uses it
    ''' only when HasConcrete is True.
    ''' </summary>
    Public D As Single          'height of the grouting
    Public ConcreteId As Integer
    Public HasConcrete As Boolean

    ''' <summary>
    ''' Rebuilt by ParametrizationConcreteSection as a Type 9 section holding this steel beam. It
    ''' goes stale if the fields change without a rebuild.
    ''' </summary>
    Friend SectionConcreteSection As SectionModule.ConcreteSection
    Friend DetailedSection As SectionAnalysis.SectionState
    Friend DetailedSectionYY As SectionAnalysis.SectionState
    ''' <summary>
    ''' The steel shape record. Every property, drawing and output method reads its Type, D, bf, tf,
    ''' tw, tP, A, Ixx, Iyy, E and Rotation.
    ''' </summary>
    Friend steelbeam As New SteelBeamXml.SteelBeamSection
    'variables used for graphics
    Public SectionGraphics As New GraphicsSteel
    Public SideGraphics As New GraphicsSteelSide
    ''' <summary>
    ''' These start at the Type 2 values set by adjustNumVertexes, and must equal the lengths of the
    ''' arrays that the matching DrawSection3D builder returns.
    ''' </summary>
    Public numVertex As Integer = 36
    Public numIndices As Integer = 16
    Public numSideNdices As Integer = 32
    Public numWireIndices As Integer = 16
    Public numWireSideIndices As Integer = 16
    ''' <summary>
    ''' HasConcrete keeps the Boolean default False. The concrete section is built last, so it sees
    ''' the name and the default grout diameter of 50.
    ''' </summary>
    Sub New(ByVal name)
        SectionType = 3
        Me.Name = name
        ConcreteId = 0
        D = 50
        ParametrizationConcreteSection()
    End Sub
    ''' <summary>
    ''' Clamps only the upper end. With three concrete materials (upper bound 2), a stored
    ''' ConcreteId of 5 becomes 2.
    ''' </summary>
    Overrides Function CheckMaterialIndexes()
        ConcreteId = Min(ConcreteId, ModMain.Concrete.GetUpperBound(0))
    End Function
    Overrides Function getE()
        Return steelbeam.E
    End Function
    ''' <summary>
    ''' Bending inertia about the first axis. Prismatic sections rotate Ixx and Iyy by Rotation
    ''' given in degrees. Non-prismatic ones use a thin circular ring, whatever the Type.
    ''' </summary>
    Overrides Function getI(optional ByVal percentage as Single = 1, optional ByVal previousSectionId as Integer = 0, optional ByVal isNonPrismatic as boolean = false)
            Dim theta As Single = steelbeam.Rotation * 2 * PI / 360 'in radians
            If isNonPrismatic then 
            ' Linear interpolation from the previous section's steel D (percentage 0) to this one
            ' (percentage 1). With 200 and 100 at 0.5 the result is 150.
            Dim D1 As Single = percentage * (steelbeam.D - ModMain.NonHelicalSections(previousSectionId).getSteelSection.D) + ModMain.NonHelicalSections(previousSectionId).getSteelSection.D
            Dim tp1 As Single = percentage * (-ModMain.NonHelicalSections(previousSectionId).getSteelSection.tp + steelbeam.tP) + ModMain.NonHelicalSections(previousSectionId).getSteelSection.tp
            ' Ring inertia PI(D1^4 - (D1-2tp1)^4)/64. D1=150 and tp1=8 give about 9.02e6.
            Return PI * D1 ^ 4 / 64 - PI * (D1 - tp1 * 2) ^ 4 / 64
            else
            ' Mohr rotation of the principal inertias. With Ixx=100 and Iyy=40, Rotation 0 gives
            ' 100 and Rotation 90 gives 40.
            Return (steelbeam.Ixx + steelbeam.Iyy) / 2 + (steelbeam.Ixx - steelbeam.Iyy) / 2 * Cos(2 * theta)
            end if		
    End Function
    ''' <summary>
    ''' Same as getI but a quarter turn further, so the two always add up to Ixx+Iyy. With Ixx=100,
    ''' Iyy=40 and Rotation 0 this returns 40.
    ''' </summary>
    Function getIz(Optional ByVal percentage As Single = 1, Optional ByVal previousSectionId As Integer = 0, optional ByVal isNonPrismatic As Boolean = false)
        Dim theta As Single = PI / 2 + steelbeam.Rotation * 2 * PI / 360 'in radians
            If isNonPrismatic Then 
                Dim D1 As Single = percentage * (steelbeam.D - ModMain.NonHelicalSections(previousSectionId).getSteelSection.D) + ModMain.NonHelicalSections(previousSectionId).getSteelSection.D
                Dim tp1 As Single = percentage * (-ModMain.NonHelicalSections(previousSectionId).getSteelSection.tp + steelbeam.tP) + ModMain.NonHelicalSections(previousSectionId).getSteelSection.tp
                Return PI * D1 ^ 4 / 64 - PI * (D1 - tp1 * 2) ^ 4 / 64
            Else
                Return (steelbeam.Ixx + steelbeam.Iyy) / 2 + (steelbeam.Ixx - steelbeam.Iyy) / 2 * Cos(2 * theta)
            End If		
    End Function

    ''' <summary>
    ''' Axial area transformed to steel. Grout adds Ec/Es times its area. Isplugged is not read
    ''' here.
    ''' </summary>
    Overrides Function getA(optional ByVal Isplugged as boolean = false,optional ByVal percentage as Single = 1,optional ByVal previousSectionId as Integer = 0,optional ByVal isNonPrismatic as boolean = false) 
        Dim A As Single = 0
        If isNonPrismatic then 
        Dim D1 As Single = percentage * (steelbeam.D - ModMain.NonHelicalSections(previousSectionId).getSteelSection.D) + ModMain.NonHelicalSections(previousSectionId).getSteelSection.D
        Dim tp1 As Single = percentage * (-ModMain.NonHelicalSections(previousSectionId).getSteelSection.tp + steelbeam.tP) + ModMain.NonHelicalSections(previousSectionId).getSteelSection.tp
        ' Grout diameter interpolated from the previous section's D in the same way as the steel
        ' diameter.
        Dim D2 As Single = percentage * ((-ModMain.NonHelicalSections(previousSectionId).D) + D) + ModMain.NonHelicalSections(previousSectionId).D
        ' Forcing D2 to zero skips both grout branches below, so only the interpolated steel ring
        ' is counted.
        if Not HasConcrete Then D2 = 0
        A = PI * D1 ^ 2 / 4 - PI * (D1 - tp1 * 2) ^ 2 / 4
        ' Grout at least as wide as the pipe fills the disk minus the steel already counted. When
        ' it is narrower, the whole grout disk is added.
        if D2 >= D1 Then
            A += ModMain.Concrete(ConcreteId).E / steelbeam.E * (PI * D2 ^ 2 / 4 - A)
        elseif D2 < D1 And D2 > 0 Then
            A += ModMain.Concrete(ConcreteId).E / steelbeam.E * (PI * D2 ^ 2 / 4)
        End If 
        else 
        ' A=30, D=100, steel D=80 and Ec/Es=0.15 give 30 + 0.15*(7853.98-30) = about 1203.6.
        A = steelbeam.A
        If HasConcrete Then
            If D >= steelbeam.D Then
                A += ModMain.Concrete(ConcreteId).E / steelbeam.E * (PI * (D ^ 2) / 4 - A)
            ElseIf D < steelbeam.D And D > 0 Then
                A += ModMain.Concrete(ConcreteId).E / steelbeam.E * (PI * (D ^ 2) / 4)
            End If
        End If
        end if
        
        Return A
    End Function
    ''' <summary>
    ''' Gross area taken by end bearing. Plugging replaces the steel area with the full outline
    ''' area, and grout can replace or add to it. Areas are not scaled by modular ratio.
    ''' </summary>
    Overrides Function getAbearing(optional ByVal Isplugged as boolean = false,optional ByVal percentage as Single = 1,optional ByVal previousSectionId as Integer = 0,optional ByVal isNonPrismatic as boolean = false) 
        Dim A As Single
        If isNonPrismatic then 
        Dim D1 As Single = percentage * (steelbeam.D - ModMain.NonHelicalSections(previousSectionId).getSteelSection.D) + ModMain.NonHelicalSections(previousSectionId).getSteelSection.D
        Dim tp1 As Single = percentage * (-ModMain.NonHelicalSections(previousSectionId).getSteelSection.tp + steelbeam.tP) + ModMain.NonHelicalSections(previousSectionId).getSteelSection.tp
        Dim D2 As Single = percentage * ((-ModMain.NonHelicalSections(previousSectionId).D) + D) + ModMain.NonHelicalSections(previousSectionId).D
        A = PI * D1 ^ 2 / 4 - PI * (D1 - tp1 * 2) ^ 2 / 4
        ' A plugged tapered pipe bears on its whole outer disk rather than on the ring.
        if Isplugged then
            A = PI * D1 ^ 2 / 4
        end if
        ' Grout wider than the pipe gives the grout disk alone. Narrower positive grout adds its
        ' disk only to an open ring.
        if D2 >= D1 Then
            A = PI * D2 ^ 2 / 4
        elseif D2 < D1 And D2 > 0 Then
            if Not Isplugged Then
                A += PI * D2 ^ 2 / 4
            end if
        End If 
        else 
        A = steelbeam.A
        ' Outline areas by Type: circle for 1, D squared for 2, D*bf for 0 and 3. Type 9 instead
        ' adds the two web-side recesses, (bf-tw)*(D-2tf), to the steel area.
        If Isplugged And steelbeam.Type = 1 Then
            A = PI * steelbeam.D ^ 2 / 4
        End If
        If Isplugged And steelbeam.Type = 2 Then
            A = (steelbeam.D) ^ 2
        End If
        If Isplugged And steelbeam.Type = 0 Then
            A = steelbeam.D * steelbeam.bf
        End If
        If Isplugged And steelbeam.Type = 3 Then
            A = steelbeam.D * steelbeam.bf
        End If
        If Isplugged And steelbeam.Type = 9 Then
            A = A + (steelbeam.bf - steelbeam.tw) * (steelbeam.D - steelbeam.tf * 2)
        End If
        ' When the grout diameter reaches steel D, the grout disk replaces every figure above,
        ' including plugged ones.
        If HasConcrete Then
            If D >= steelbeam.D Then
                A = PI * (D ^ 2) / 4
            ElseIf D < steelbeam.D And D > 0 Then
                ' Narrower grout is added only to an open section or to Type 0. For Types 1, 2, 3
                ' and 9, a plugged outline already covers it.
                If Not Isplugged Or steelbeam.Type = 0 Then
                    A += PI * (D ^ 2) / 4
                End If
            End If
        End If
        end if

        Return A
    End Function 'pipe area for load bering purposes
    ''' <summary>
    ''' Area of the soil plug alone, which is the plugged outline area minus the steel area. It
    ''' returns 0 whenever grout is present or the section is not plugged.
    ''' </summary>
    Overrides function getAbearingSoil(Optional ByVal Isplugged As Boolean = False)
        If HasConcrete Then
            Return 0
        else 
            If Not Isplugged Then Return 0
            Dim A = steelbeam.A
            If steelbeam.Type = 1 Then
                A = PI * (steelbeam.D) ^ 2 / 4
            End If
            If steelbeam.Type = 2 Then
                A = (steelbeam.D) ^ 2
            End If
            If steelbeam.Type = 0 Then
                A = steelbeam.D * steelbeam.bf
            End If
            If steelbeam.Type = 3 Then
                A = steelbeam.D * steelbeam.bf
            End If
            If steelbeam.Type = 9 Then
                A = A + (steelbeam.bf - steelbeam.tw) * (steelbeam.D - steelbeam.tf * 2)
            End If
            ' For Type 1 with D=100 and A=30, this gives 7853.98 - 30 = 7823.98.
            return A - steelbeam.A
        End If
    End function
    ''' <summary>
    ''' Packs the scaled properties into an ElasticSection. Mass is scaled by scaleA and both widths
    ''' by scaleX. When tapered, the interpolation arguments go to every geometric getter except
    ''' getE and getMass.
    ''' </summary>
    Overrides Function getElasticSection(ByVal  id, ByVal  scaleA, ByVal  scaleX, ByVal  scaleE, ByVal  scaleI,optional ByVal  istapered =false,optional Byref  previoussectionid =0,optional Byref  percentage =1) As Object
        Dim ElSec As New ElasticSection

        If istapered Then
            ElSec.inputElastic(id, scaleA * getA(percentage:=percentage, previousSectionId:=previoussectionid, isNonPrismatic:=istapered), scaleE * getE(), scaleI * getI(percentage:=percentage, previousSectionId:=previoussectionid, isNonPrismatic:=istapered), scaleI * getIz(percentage:=percentage, previousSectionId:=previoussectionid, isNonPrismatic:=istapered), scaleA * getMass(), scaleX * getD(percentage:=percentage, previousSectionId:=previoussectionid, isNonPrismatic:=istapered), scaleX * getDside(percentage:=percentage, previousSectionId:=previoussectionid, isnonprismatic:=istapered))
        Else
                ElSec.inputElastic(id, scaleA * getA(), scaleE * getE(), scaleI * getI(), scaleI * getIz(), scaleA * getMass(), scaleX * getD(), scaleX * getDside())
            End If
        Return ElSec

    End Function
    ''' <summary>
    ''' Returns 1 only when grout is present and wider than the steel's outer size, which is bf for
    ''' Type 0 and D for the rest. Otherwise it returns 0.
    ''' </summary>
    Overrides Function getExternalMaterial()
        If HasConcrete Then
            Dim D2 As Single
            If steelbeam.Type = 0 Then
                D2 = steelbeam.bf
            Else
                D2 = steelbeam.D
            End If
            If D > D2 Then
                Return 1
            Else
                Return 0
            End If
        Else
            Return 0
        End If
    End Function
    Function getTp()
        Return steelbeam.tP
    End Function
    ''' <summary>
    ''' Overall width on the first axis. A non-prismatic section is the larger of the interpolated
    ''' pipe diameter and the grout D, even without concrete.
    ''' </summary>
    Overrides Function getD(optional ByVal percentage as Single = 1,optional ByVal previousSectionId as Integer = 0,optional ByVal isNonPrismatic as boolean = false)
            if isNonPrismatic then 
            return max(CSng(percentage * (steelbeam.D - ModMain.NonHelicalSections(previousSectionId).getSteelSection.D) + ModMain.NonHelicalSections(previousSectionId).getSteelSection.D),D)
            else
            Dim D1 As Single
            ' Types 0, 3 and 2 project their bf-by-D box through Rotation. At 0 degrees this gives
            ' bf, at 90 it gives D, and at 45 it gives (bf+D)*0.707.
            If steelbeam.Type = 0 Or steelbeam.Type = 3 Or steelbeam.Type = 2 Then
                Dim theta As Single = steelbeam.Rotation * PI / 180 'in radians
                D1 = steelbeam.bf * Abs(Cos(theta)) + steelbeam.D * Abs(Sin(theta))
            Else
                D1 = steelbeam.D
            End If
            If HasConcrete Then
                Return Max(D, D1)
            Else
                Return D1
            End If
            end if	
    End Function
    ''' <summary>
    ''' Taper angle in degrees, nonzero only for a tapered Type 1 pipe. It is computed from the half
    ''' difference of the diameters over the converted length Li.
    ''' </summary>
    Overrides Function getOmega(Optional Byref tampered = False, Optional Byref previousSectionid = 0,optional Byref Li = 0)
        'if necessary implement the unique variable angle update for conical sections
        If steelbeam.Type = 1 And tampered Then
            ' Previous D=200, this D=100 and ConvLD*Li=500 give atan(50/500), about 5.71 degrees.
            Return 180 / PI * Atan((ModMain.NonHelicalSections(previousSectionid).getSteelSection.D - steelbeam.D) / 2 / (MOD_3D_Project.GeneralInfo().ConvLD * Li))
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Counterpart of getD on the other axis. The projection swaps bf and D, so Rotation 0 gives D.
    ''' </summary>
    Overrides Function getDside(Optional ByVal percentage As Single = 1, Optional ByVal previousSectionId As Integer = 0, optional ByVal isNonPrismatic As Boolean = false)
            if isNonPrismatic Then
                Return CSng(percentage * (steelbeam.D - ModMain.NonHelicalSections(previousSectionId).getSteelSection.D) + ModMain.NonHelicalSections(previousSectionId).getSteelSection.D)
            else
                Dim D1 As Single
                If steelbeam.Type = 0 Or steelbeam.Type = 3 Or steelbeam.Type = 2 Then
                    Dim theta As Single = steelbeam.Rotation * PI / 180 'in radians
                    D1 = Abs(Cos(theta)) * steelbeam.D + Abs(Sin(theta)) * steelbeam.bf
                Else
                    D1 = steelbeam.D
                End If
                If HasConcrete Then
                    Return max(D,D1)
                Else
                    Return D1
                End If
            end if	
    End Function
    ''' <summary>
    ''' Same as getDside, but it reads the previous section from the list passed in instead of
    ''' ModMain. The prismatic branch uses steelbeam.D for every type and ignores Rotation.
    ''' </summary>
    Function getDsideWiz(ByRef  nonhelicalsections As List(of Object),Optional ByVal  percentage As Single = 1, Optional ByVal  previousSectionId As Integer = 0,optional ByVal isNonPrismatic As Boolean = false)
		    if isNonPrismatic Then
                Return CSng(percentage * (steelbeam.D - nonhelicalsections(previousSectionId).getSteelSection.D) + nonhelicalsections(previousSectionId).getSteelSection.D)
            else
                Dim D1 As Single
                If steelbeam.Type = 0  Then
                    D1 = steelbeam.D
                Else
                    D1 = steelbeam.D
                End If
                If HasConcrete Then
                    Return max(D,D1)
                Else
                    Return D1
                End If
            end if	
	End Function
    ''' <summary>
    ''' The larger of the grout circumference (zero without concrete) and the steel perimeter from
    ''' SteelBeamHelpers.
    ''' </summary>
    Overrides Function getPerimeter(Optional ByVal percentage as Single = 1,optional ByVal previousSectionId as Integer = 0,optional ByVal isNonPrismatic as boolean = false)
            Dim P As Single = PI * D
            If HasConcrete = False Then P = 0
            P = Math.Max(P, SteelBeamHelpers.steelBeamPerimeter(steelbeam))
            Return P
    End Function
	''' <summary>
	''' Returns a cross-sectional area. The tapered branch follows getAbearing's rules but reads
	''' getD and getTp from the previous section and does not zero D2 when HasConcrete is False.
	''' </summary>
	Function getVolume(isplugged as boolean, optional ByVal percentage as Single = 1,optional ByVal previousSectionId as Integer = 0,optional ByVal isNonPrismatic as boolean = false)
		if isNonPrismatic then
        With steelbeam
		Dim  A As Single = 0
		Dim D1 As Single = percentage * (steelbeam.D - ModMain.NonHelicalSections(previousSectionId).getD) + ModMain.NonHelicalSections(previousSectionId).getD
        Dim tp1 As Single = percentage * (-ModMain.NonHelicalSections(previousSectionId).getTp + steelbeam.tP) + ModMain.NonHelicalSections(previousSectionId).getTp
        Dim D2 As Single = percentage * ((-ModMain.NonHelicalSections(previousSectionId).D) + D) + ModMain.NonHelicalSections(previousSectionId).D
		A = PI * D1 ^ 2 / 4 - PI * (D1 - tp1 * 2) ^ 2 / 4
		if isplugged then
            A = PI * D1 ^ 2 / 4
        end if
        if D2 >= D1 Then
            A = PI * D2 ^ 2 / 4
        elseif D2 < D1 And D2 > 0 Then
            if Not isplugged Then
                A += PI * D2 ^ 2 / 4
            end if
        End If 
		return A
        End With
		else
		' Prismatic sections hand off to getAbearing, so plugging and grout follow the Type rules
		' there.
		return getAbearing(isplugged)
		end if	
	End Function
    ''' <summary>
    ''' The new section gets the same field values and then rebuilds its own concrete section from
    ''' them.
    ''' </summary>
    Overrides Function cloneMe()
        Dim s As New SteelVarSec(Name) With {.SectionType = SectionType, .D = D, .ConcreteId = ConcreteId, .steelbeam = steelbeam}
        s.ParametrizationConcreteSection()
        Return s
    End Function
    ''' <summary>
    ''' Clears the picture and draws the cross-section. The tapered case uses the interpolated grout
    ''' diameter and the steel built by getSteelSection.
    ''' </summary>
    Overrides Sub DrawSection(ByRef illustration As PictureBox, ByRef graphics As System.Drawing.Graphics, Optional ByVal percentage As Single = 1, Optional ByVal previousSectionId As Integer = 0, optional ByVal isNonPrismatic as Boolean = false)
        'define draw element for rendering

        SectionGraphics.define(illustration, illustration.BackColor, False, 0)
        graphics.Clear(illustration.BackColor)
        'input the shapes to be rendered
        Dim D1 As Single
        Dim steelbeam2 As SteelBeamXml.SteelBeamSection 
        if (isNonPrismatic) Then
        ' Grout diameter interpolated between the previous section's D and this one by percentage.
        D1 = ModMain.NonHelicalSections(previousSectionId).D + (D - ModMain.NonHelicalSections(previousSectionId).D) * percentage
        steelbeam2=getSteelSection(percentage, previousSectionId, true)
        SectionGraphics.inputDrawdata(D1, steelbeam2, HasConcrete)

        Else
        SectionGraphics.inputDrawdata(D, steelbeam, HasConcrete)
        End If

        'render
        SectionGraphics.rendering(graphics)
    End Sub
    ''' <summary>
    ''' Draws the pile elevation. Grout diameters are converted by ConvDX before they are passed on.
    ''' </summary>
    Overrides Sub DrawSide(ByRef illustration As PictureBox, ByRef graphics As System.Drawing.Graphics, ByRef mybuffer As BufferedGraphics, ByVal Lall As Single, ByVal DL As Single, ByVal Li As Single, ByVal scaleX As Single, ByVal scaleY As Single, ByVal pointofAxis As Single, Optional isNonPrismatic As Boolean = false, optional ByVal previousSectionId As Integer = 0)
        'define draw element for rendering
        SideGraphics.define(illustration, illustration.BackColor, True, mybuffer)

        'input the shapes to be rendered
        If (isNonPrismatic) Then
        ' Tapered: the previous section's steel and grout diameter are passed as the other end.
        SideGraphics.inputDrawdata(Lall, DL, Li, D * MOD_3D_Project.GeneralInfo().ConvDX, steelbeam, ModMain.NonHelicalSections(previousSectionId).getSteelSection, pointofAxis, scaleX, scaleY, MOD_3D_Project.Project3D.GeneralInfo.ConvDX, isNonPrismatic, ModMain.NonHelicalSections(previousSectionId).D * MOD_3D_Project.GeneralInfo().ConvDX)
        Else 
        ' Prismatic: steelbeam is passed for both ends, so the elevation has a constant outline.
        SideGraphics.inputDrawdata(Lall, DL, Li, D * MOD_3D_Project.GeneralInfo().ConvDX, steelbeam, steelbeam, pointofAxis, scaleX, scaleY, MOD_3D_Project.Project3D.GeneralInfo.ConvDX)
        End If


        'render
        SideGraphics.draw()
    End Sub
	''' <summary>
	''' Writes one NonHelicalSection element whose child names match what ReadFromXML looks for,
	''' plus SectionType and UnitSystem.
	''' </summary>
	Sub WriteToXML(ByRef x As XmlWriter,ByRef ID As String)
        x.WriteStartElement("NonHelicalSection")
        x.WriteAttributeString("ID", id)
        x.WriteElementString("SectionType", SectionType)
        x.WriteElementString("UnitSystem", MOD_3D_Project.Project3D.GeneralInfo.UnitSystem)
        x.WriteElementString("Name", Name)
        x.WriteElementString("D", D)
        x.WriteElementString("ConcreteId", ConcreteId)
        x.WriteElementString("HasConcrete", HasConcrete)

        ' The steel record goes into a nested SteelBeamSection element, which ReadFromXML hands
        ' back to SteelBeamFromXML with the same "Steel 1" tag.
        SteelBeamToXML(x, "Steel 1", steelbeam, "SteelBeamSection")

        x.WriteEndElement()
    End Sub
    ''' <summary>
    ''' Children are matched by local name, so their order does not matter and unknown elements are
    ''' skipped. SectionType and UnitSystem are not read here.
    ''' </summary>
    Sub ReadFromXML(ByRef xL As XmlNode)
        For Each item As XmlNode In xL.ChildNodes
            Select Case item.LocalName
                Case "Name"
                    Name = item.InnerText
                Case "D"
                    ' Implicit conversion from the element text. Text that cannot be read as a
                    ' number or Boolean throws.
                    D = item.InnerText
                Case "ConcreteId"
                    ConcreteId = item.InnerText
                Case "HasConcrete"
                    HasConcrete = item.InnerText
                Case "SteelBeamSection"
                    SteelBeamFromXML(item, "Steel 1", steelbeam)

            End Select
        Next item
        ' Rebuilds the concrete section so that it matches the loaded fields.
        ParametrizationConcreteSection()
    End Sub
    ''' <summary>
    ''' Creates a new concrete section each time rather than editing the old one, then copies name,
    ''' material, grout diameter and concrete flag into it.
    ''' </summary>
    Sub ParametrizationConcreteSection()
        SectionConcreteSection = New SectionModule.ConcreteSection(1)
        SectionConcreteSection.Name = Name
        SectionConcreteSection.Type = 9
        SectionConcreteSection.ConcMatIndex = ConcreteId
        SectionConcreteSection.Height = D
        SectionConcreteSection.HasSteelBeams = True
        SectionConcreteSection.SteelSecHasConc = HasConcrete
        ' Cleared before the add so that the rebuilt section always holds exactly one positioned
        ' beam, which ParametrizationFromConcreteSection later reads as SteelBeams(0).
        SectionConcreteSection.SteelBeams.Clear()
		Dim pos As New SectionModule.PositionedSteelBeam()
            pos.SteelSection = steelbeam
            SectionConcreteSection.SteelBeams.Add(pos)
    End Sub
    ''' <summary>
    ''' Reverse of ParametrizationConcreteSection: the fields are read back from an edited concrete
    ''' section and its first steel beam.
    ''' </summary>
    Friend Sub ParametrizationFromConcreteSection(ByRef concretesection As SectionModule.ConcreteSection)
        Name = concretesection.Name
        D = concretesection.Height
        HasConcrete = concretesection.SteelSecHasConc
        ConcreteId = concretesection.ConcMatIndex
        steelbeam = concretesection.SteelBeams(0).SteelSection
        ' Strengths are set on this object's own SectionConcreteSection, not on the argument.
        SectionConcreteSection.SetFcFy(ModMain.Concrete, ModMain.RebarSteel)
        ' A zero modulus would make every Ec/Es ratio in getA divide by zero, so it falls back to
        ' the first steel material.
        If steelbeam.E = 0 Then
            steelbeam.E = ModMain.Steel(0).E
        End If
    End Sub
     ''' <summary>
     ''' Sets the fields directly and applies the same zero-modulus fallback. It does not rebuild
     ''' SectionConcreteSection.
     ''' </summary>
     Friend Sub WizardInput(ByVal H,ByVal ConcMatindex,ByVal BM, ByVal HasConcB)
		 D=H
         ConcreteId = ConcMatindex
         HasConcrete = HasConcB
         steelbeam = BM
         If steelbeam.E = 0 Then
            steelbeam.E = ModMain.Steel(0).E
         End If
    End Sub
    ''' <summary>
    ''' The untapered case returns the stored section itself. Tapered requests get a copy rescaled
    ''' by percentage, so the stored one is not changed.
    ''' </summary>
    Function getConcreteSection(Optional ByVal istappered = false,Optional ByVal percentage = 1)
		if Istappered Then 
            Dim ConcSec As New SectionModule.ConcreteSection(1)
            SectionConcreteSection.Copy(ConcSec)
            ConcSec = ConcSec.RescaleSection(percentage,false)
            return ConcSec
        else
		return SectionConcreteSection
		End If
	End Function
	''' <summary>
	''' Returns this section's steel, or a pipe rebuilt from interpolated diameter and wall
	''' thickness when tapering or when percentage is not 1.
	''' </summary>
	function getSteelSection(Optional ByVal percentage as Single = 1,Optional ByVal previousSectionId as Integer = 0,optional ByVal isNonPrismatic as boolean = false)
		if isNonPrismatic or percentage <> 1 then
            Dim pipeBeam As SteelBeamXml.SteelBeamSection = steelbeam
            ' Written as previous minus percentage times the difference: percentage 0 gives the
            ' previous D and 1 gives this one.
            Dim D2 As Single = -percentage * (ModMain.NonHelicalSections(previousSectionId).getSteelSection.D - steelbeam.D) + ModMain.NonHelicalSections(previousSectionId).getSteelSection.D
            Dim tp2 As Single = -percentage * (ModMain.NonHelicalSections(previousSectionId).getSteelSection.tp - steelbeam.tP) + ModMain.NonHelicalSections(previousSectionId).getSteelSection.tp
            ' CalculateSteelbeamPipe fills pipeBeam's pipe properties from D2 and tp2.
            CalculateSteelbeamPipe(pipeBeam, D2, tp2)
        Return pipeBeam
        Else
		return steelbeam
		End If
	End function
    ''' <summary>
    ''' True only when grout is wider than the steel: for Type 0 wider than both D and bf, for other
    ''' types wider than D.
    ''' </summary>
    Function isInternal()
        If HasConcrete Then
            If steelbeam.Type = 0 Then
                If D > steelbeam.D And D > steelbeam.bf Then
                    Return True
                Else
                    Return False
                End If
            Else
                If D > steelbeam.D Then
                    Return True
                Else
                    Return False
                End If
            End If
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Converts the steel record and the grout diameter with the same length factor, then rebuilds
    ''' the concrete section so that it carries the new values.
    ''' </summary>
    Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
        ModifyUnits_SteelBeam(steelbeam, U, DoRound)
        D *= U.Dx
        ParametrizationConcreteSection()
    End Sub
    Function getSteelBeamType()
        Return steelbeam.Type
    End Function
    ''' <summary>
    ''' Type selects the text: 0 and 2 are fixed labels, 1 the shape name, 3 the dimensions. Any
    ''' other value returns an empty string. D2 and Tp2 appear only for a tapered pipe.
    ''' </summary>
    Function quickSummary(ByVal Type As Integer, Optional ByVal istampered As Boolean = False, Optional ByRef D2 As Single = 0, Optional ByRef Tp2 As Single = 0)
        Dim s As String = ""
        If Type = 0 Then
            s = " Section "
        ElseIf Type = 1 Then
            If steelbeam.Type = 0 Then
                s = " Steel I beam"
            ElseIf steelbeam.Type = 2 Then
                s = " Steel Hollow Square"
            Else
                If istampered Then
                    s = " Tampered Steel Pipe"
                Else
                    s = " Steel Pipe"
                End If
            End If
        ElseIf Type = 2 Then
            s = "Section Dimensions"
        ElseIf Type = 3 Then
            If steelbeam.Type = 0 Then
                s = "H=" & steelbeam.D & MOD_3D_Project.GeneralInfo().UnitD & ", bf=" & steelbeam.bf & MOD_3D_Project.GeneralInfo().UnitD & ",tf=" & steelbeam.tf & MOD_3D_Project.GeneralInfo().UnitD & ",tw=" & steelbeam.tw & MOD_3D_Project.GeneralInfo().UnitD
            ElseIf steelbeam.Type = 2 Then
                s = "D=" & steelbeam.D & MOD_3D_Project.GeneralInfo().UnitD & ", tp=" & steelbeam.tP & MOD_3D_Project.GeneralInfo().UnitD
            Else
                If istampered Then
                    s = "Dp1=" & steelbeam.D & MOD_3D_Project.GeneralInfo().UnitD & ", tp1=" & steelbeam.tP & MOD_3D_Project.GeneralInfo().UnitD & "Dp2=" & D2 & MOD_3D_Project.GeneralInfo().UnitD & ", tp2=" & Tp2 & MOD_3D_Project.GeneralInfo().UnitD
                Else
                    s = "Dp=" & steelbeam.D & MOD_3D_Project.GeneralInfo().UnitD & ", tp=" & steelbeam.tP & MOD_3D_Project.GeneralInfo().UnitD
                End If

            End If
        End If
        Return s
    End Function
    ''' <summary>
    ''' Builds a 3-by-2 table of label and value rows: shape, dimensions and grouting.
    ''' </summary>
    Overrides Function getSectionDescription(optional ByVal istampered As Boolean = False, Optional ByRef D2 As Single = 0, Optional ByRef Tp2 As Single = 0)
        Dim s(2, 1) As String
        s(0, 0) = " Section Shape"
        If steelbeam.Type = 0 Then
            s(0, 1) = " Steel I beam section"
            s(1, 0) = "Section Dimensions"
            s(1, 1) = "H=" & steelbeam.D & MOD_3D_Project.GeneralInfo().UnitD & ", bf=" & steelbeam.bf & MOD_3D_Project.GeneralInfo().UnitD & ",tf=" & steelbeam.tf & MOD_3D_Project.GeneralInfo().UnitD & ",tw=" & steelbeam.tw & MOD_3D_Project.GeneralInfo().UnitD
        ElseIf steelbeam.Type = 2 Then
            s(0, 1) = " Steel Hollow Square section"
            s(1, 0) = "Section Dimensions"
            s(1, 1) = "D=" & steelbeam.D & MOD_3D_Project.GeneralInfo().UnitD & ", tp=" & steelbeam.tP & MOD_3D_Project.GeneralInfo().UnitD
        Else
            If istampered Then
                s(0, 1) = " Tampered Steel Pipe Section"
                s(1, 0) = "Section Dimensions"
                s(1, 1) = "Dp1=" & steelbeam.D & MOD_3D_Project.GeneralInfo().UnitD & ", tp1=" & steelbeam.tP & MOD_3D_Project.GeneralInfo().UnitD & "Dp2=" & D2 & MOD_3D_Project.GeneralInfo().UnitD & ", tp2=" & Tp2 & MOD_3D_Project.GeneralInfo().UnitD
            Else
                s(0, 1) = " Steel Pipe Section"
                s(1, 0) = "Section Dimensions"
                s(1, 1) = "Dp=" & steelbeam.D & MOD_3D_Project.GeneralInfo().UnitD & ", tp=" & steelbeam.tP & MOD_3D_Project.GeneralInfo().UnitD
            End If
        End If
		s(2,0)="Section Grouting"
		' A grout diameter of zero or less is reported as no grouting.
		if D>0 then
		s(2,1)="Dgrout=" & D & MOD_3D_Project.GeneralInfo().UnitD
		else
		s(2,1)="No grouting"
	    end if
        Return s
    End Function
    ''' <summary>
    ''' Chooses the 3D mesh by Type and converts lengths by ConvDX. Types other than 0 and 2 are
    ''' drawn as a pipe.
    ''' </summary>
    Function DrawSection3D(ByVal xc, ByVal yc, ByVal zc, ByVal vertexId, ByVal connectWithPrevious, ByVal thetax, ByVal thetay, ByVal thetaz, ByVal wireOffset, Optional ByVal color = 0)
		if steelbeam.Type=0 then
		Return DrawSection3Dbeam(steelbeam.bf * MOD_3D_Project.GeneralInfo().ConvDX,steelbeam.D * MOD_3D_Project.GeneralInfo().ConvDX,steelbeam.tf * MOD_3D_Project.GeneralInfo().ConvDX,steelbeam.tw * MOD_3D_Project.GeneralInfo().ConvDX , xc, yc, zc, vertexId, connectWithPrevious, thetax, thetay, thetaz, wireOffset, color)
		elseif steelbeam.Type=2 then
		Return DrawSection3Dhs(steelbeam.D * MOD_3D_Project.GeneralInfo().ConvDX, steelbeam.tP * MOD_3D_Project.GeneralInfo().ConvDX, xc, yc, zc, vertexId, connectWithPrevious, thetax, thetay, thetaz, wireOffset, color)
		else
        ' Inner diameter is D - 2tP, so D=100 and tP=5 give a 90 inner ring.
        Return DrawSection3DPipe(steelbeam.D * MOD_3D_Project.GeneralInfo().ConvDX, (steelbeam.D - 2 * steelbeam.tP) * MOD_3D_Project.GeneralInfo().ConvDX, xc, yc, zc, vertexId, connectWithPrevious, thetax, thetay, thetaz, wireOffset, color)
		end if
	End Function
    ''' <summary>
    ''' Must be kept in step with the builders: pipe arrays hold 64 vertices (192 floats), 32 face
    ''' quads (128), 64 side quads (256), 64 wire segments (128) and 32 ring segments (64).
    ''' </summary>
    Sub adjustNumVertexes()
        If steelbeam.Type = 0 Then
            numVertex = 36
            numIndices = 12
            numSideNdices = 48
            numWireIndices = 24
            numWireSideIndices = 24
        ElseIf steelbeam.Type = 2 Then
            numVertex = 36
            numIndices = 16
            numSideNdices = 32
            numWireIndices = 16
            numWireSideIndices = 16
        Else
            numVertex = 192
            numIndices = 128
            numSideNdices = 256
            numWireIndices = 128
            numWireSideIndices = 64
        End If
    End Sub
    ''' <summary>
    ''' Bundles one pipe cross-section. Side index arrays refer to vertexId - 64 and are built only
    ''' when the mesh links back to a previous section.
    ''' </summary>
    Function DrawSection3DPipe(ByVal D, ByVal D0, ByVal xc, ByVal yc, ByVal zc, ByVal vertexId, ByVal connectWithPrevious, ByVal thetax, ByVal thetay, ByVal thetaz, ByVal wireOffset, Optional ByVal color = 0)
        Dim S As New SectionGraphicsStorage

        'prepare data for graphics representation
        S.Sectionvertices = SectionVerticesPipe(D, D0, xc, yc, zc, thetax, thetay, thetaz)
        S.Wirevertices = SectionWireVerticesPipe(D, D0, xc, yc, zc, thetax, thetay, thetaz, wireOffset)
        S.Sectionindices = SectionIndicesPipe(vertexId)
        S.Sectioncolors = SectionColorsPipe(color)
        S.Wireindices = WireIndicesPipe(vertexId)
        S.Wirecolors = WireColorsPipe()
        If connectWithPrevious Then
            S.SideIndices = SideIndicesPipe(vertexId)
            S.WireSideIndices = WireSideIndicesPipe(vertexId)
        End If

        S.renderingstyle = 0
        Return S
    End Function
    ''' <summary>
    ''' Vertices 0-31 form the outer ring and 32-63 the inner ring, offset by 96 floats. Angles step
    ''' by 2PI/32, starting at 2PI/32 and ending at 2PI.
    ''' </summary>
    Function SectionVerticesPipe(ByVal D, ByVal D0, ByVal xc, ByVal yc, ByVal zc, ByVal thetax, ByVal thetay, ByVal thetaz)
        'translation based on xc,yc
        Dim vertices(191) As Single
        Dim i As Integer
        For i = 1 To 32
            vertices(3 * (i - 1)) = xc + D / 2 * Cos(i / 32 * 2 * PI)
            vertices(3 * (i - 1) + 1) = yc + D / 2 * Sin(i / 32 * 2 * PI)
            vertices(3 * (i - 1) + 2) = zc
        Next i
        For i = 1 To 32
            vertices(3 * (i - 1) + 96) = xc + D0 / 2 * Cos(i / 32 * 2 * PI)
            vertices(3 * (i - 1) + 1 + 96) = yc + D0 / 2 * Sin(i / 32 * 2 * PI)
            vertices(3 * (i - 1) + 2 + 96) = zc
        Next i
        'rotation
        Dim count As Double = vertices.Count / 3
        Dim j As Double = 1
        Do Until j > count
            Me.rotatePoint(vertices(3 * (j - 1)), vertices(3 * (j - 1) + 1), vertices(3 * (j - 1) + 2), xc, yc, zc, thetax, thetay, thetaz)
            j += 1
        Loop

        Return vertices
    End Function
    ''' <summary>
    ''' One quad for each 1/32 sector, joining outer vertices i and i+1 to inner vertices i+1 and i.
    ''' </summary>
    Function SectionIndicesPipe(ByVal vertexId)
        Dim i As Integer
        Dim indices(127) As Integer
        For i = 0 To 30
            indices(4 * i) = vertexId + i
            indices(4 * i + 1) = vertexId + i + 1
            indices(4 * i + 2) = vertexId + 32 + i + 1
            indices(4 * i + 3) = vertexId + 32 + i
        Next i
        ' The last sector wraps from vertex 31 back to 0 so that the ring closes.
        i = 31
        indices(4 * i) = vertexId + i
        indices(4 * i + 1) = vertexId
        indices(4 * i + 2) = vertexId + 32
        indices(4 * i + 3) = vertexId + 32 + i
        Return indices
    End Function
    ''' <summary>
    ''' Grey shading per vertex. color 0 adds 0 to 0.1 by sin(i*PI/33); any other value gives 0.7 -
    ''' 0.15cos(2iPI/33), between 0.55 and 0.85.
    ''' </summary>
    Function SectionColorsPipe(ByVal color)
        Dim colors(191) As Single
        If color = 0 Then
            For i = 1 To 32
                colors(3 * i - 3) = 0.4117647058823529 + Sin(i * PI / 33) * 0.1
                colors(3 * i - 2) = 0.4117647058823529 + Sin(i * PI / 33) * 0.1
                colors(3 * i - 1) = 0.4117647058823529 + Sin(i * PI / 33) * 0.1
            Next i
            For i = 1 To 32
                colors(3 * i - 3 + 96) = 0.4117647058823529 + Sin(i * PI / 33) * 0.1
                colors(3 * i - 2 + 96) = 0.4117647058823529 + Sin(i * PI / 33) * 0.1
                colors(3 * i - 1 + 96) = 0.4117647058823529 + Sin(i * PI / 33) * 0.1
            Next i
        Else
            For i = 1 To 32
                colors(3 * i - 3) = 0.7 - Cos(i * 2 * PI / 33) * 0.15
                colors(3 * i - 2) = 0.7 - Cos(i * 2 * PI / 33) * 0.15
                colors(3 * i - 1) = 0.7 - Cos(i * 2 * PI / 33) * 0.15
            Next i
            For i = 1 To 32
                colors(3 * i - 3 + 96) = 0.7 - Cos(i * 2 * PI / 33) * 0.15
                colors(3 * i - 2 + 96) = 0.7 - Cos(i * 2 * PI / 33) * 0.15
                colors(3 * i - 1 + 96) = 0.7 - Cos(i * 2 * PI / 33) * 0.15

            Next i
        End If
        Return colors
    End Function
    ''' <summary>
    ''' Each sector gives one outer and one inner wall quad, joining this ring to the same vertices
    ''' 64 earlier. The previous pipe section must therefore sit right before it in the vertex
    ''' buffer.
    ''' </summary>
    Function SideIndicesPipe(ByVal vertexId)
        Dim i As Integer
        Dim indices(255) As Integer
        Dim h = 64
        For i = 0 To 30
            indices(8 * i) = vertexId + i
            indices(8 * i + 1) = vertexId + i + 1
            indices(8 * i + 2) = vertexId + i + 1 - h
            indices(8 * i + 3) = vertexId + i - h
            indices(8 * i + 4) = vertexId + 32 + i
            indices(8 * i + 5) = vertexId + 32 + i + 1
            indices(8 * i + 6) = vertexId + 32 + i + 1 - h
            indices(8 * i + 7) = vertexId + 32 + i - h
        Next i
        ' Closing sector: vertex 31 joins vertex 0 on both rings and on the previous section.
        i = 31
        indices(8 * i) = vertexId + i
        indices(8 * i + 1) = vertexId
        indices(8 * i + 2) = vertexId - h
        indices(8 * i + 3) = vertexId + i - h
        indices(8 * i + 4) = vertexId + 32 + i
        indices(8 * i + 5) = vertexId + 32
        indices(8 * i + 6) = vertexId + 32 - h
        indices(8 * i + 7) = vertexId + 32 + i - h
        Return indices
    End Function
    ''' <summary>
    ''' Same ring points as SectionVerticesPipe, so the wireframe lies on the faces.
    ''' </summary>
    Function SectionWireVerticesPipe(ByVal D, ByVal d0, ByVal xc, ByVal yc, ByVal zc, ByVal thetax, ByVal thetay, ByVal thetaz, ByVal offset)
        'translation based on xc,yc
        Dim vertices(191) As Single
        Dim i As Integer
        For i = 1 To 32
            vertices(3 * (i - 1)) = xc + D / 2 * Cos(i / 32 * 2 * PI)
            vertices(3 * (i - 1) + 1) = yc + D / 2 * Sin(i / 32 * 2 * PI)
            vertices(3 * (i - 1) + 2) = zc
        Next i
        For i = 1 To 32
            vertices(3 * (i - 1) + 96) = xc + d0 / 2 * Cos(i / 32 * 2 * PI)
            vertices(3 * (i - 1) + 1 + 96) = yc + d0 / 2 * Sin(i / 32 * 2 * PI)
            vertices(3 * (i - 1) + 2 + 96) = zc
        Next i
        'rotation
        Dim count As Double = vertices.Count / 3
        Dim j As Double = 1
        Do Until j > count
            Me.rotatePoint(vertices(3 * (j - 1)), vertices(3 * (j - 1) + 1), vertices(3 * (j - 1) + 2), xc, yc, zc, thetax, thetay, thetaz)
            j += 1
        Loop

        Return vertices
    End Function
    ''' <summary>
    ''' Line pairs: for each sector, one outer edge i to i+1 and one inner edge, with the last
    ''' sector wrapping to 0 and 32.
    ''' </summary>
    Function WireIndicesPipe(ByVal vertexId)
        Dim i As Integer
        Dim indices(127) As Integer
        For i = 0 To 30
            indices(4 * i) = vertexId + i
            indices(4 * i + 1) = vertexId + i + 1
            indices(4 * i + 2) = vertexId + 32 + i
            indices(4 * i + 3) = vertexId + 32 + i + 1
        Next i
        i = 31
        indices(4 * i) = vertexId + i
        indices(4 * i + 1) = vertexId
        indices(4 * i + 2) = vertexId + 32 + i
        indices(4 * i + 3) = vertexId + 32
        Return indices
    End Function
    ''' <summary>
    ''' Left at zero, so every wire vertex is black.
    ''' </summary>
    Function WireColorsPipe()
        Dim colors(191) As Single

        Return colors
    End Function
    ''' <summary>
    ''' 31 consecutive outer-ring segments, then the segment from 0 to 31. These indices stay within
    ''' this section's vertices.
    ''' </summary>
    Function WireSideIndicesPipe(ByVal vertexId)
        Dim indices(63) As Integer
        Dim i = 1
        Do Until i > 31
            indices(2 * (i - 1)) = vertexId + (i - 1)
            indices(2 * (i - 1) + 1) = vertexId + i
            i += 1
        Loop
        indices(62) = vertexId + 0
        indices(63) = vertexId + 31
        Return indices
    End Function
    ''' <summary>
    ''' The hollow square is drawn with the same width B on both axes and the same wall th on both
    ''' sides.
    ''' </summary>
    Function DrawSection3Dhs(ByVal B, ByVal th, ByVal xc, ByVal yc, ByVal zc, ByVal vertexId, ByVal connectWithPrevious, ByVal thetax, ByVal thetay, ByVal thetaz, ByVal wireOffset, Optional ByVal color = 0)
        Dim S As New SectionGraphicsStorage

        'prepare data for graphics representation
        S.Sectionvertices = SectionVerticesHS(xc, yc, zc, B, B, th, th, thetax, thetay, thetaz)
        S.Wirevertices = SectionVerticesHS(xc, yc, zc, B, B, th, th, thetax, thetay, thetaz)
        S.Sectionindices = SectionIndicesHS(vertexId)
        S.Sectioncolors = SectionColorsHS(color)
        S.Wireindices = WireIndicesHS(vertexId)
        S.Wirecolors = WireColorsHS()
        If connectWithPrevious Then
            S.SideIndices = SideIndicesHS(vertexId)
            S.WireSideIndices = WireSideIndicesHS(vertexId)
        End If

        S.renderingstyle = 0
        Return S
    End Function
    ''' <summary>
    ''' Twelve points: 0 and 1 at the bottom corners, 2-5 along the inner bottom edge, 6-9 along the
    ''' inner top edge, 10 and 11 at the top corners. 3, 4, 7 and 8 are the corners of the hole. Bx
    ''' is measured along y and By along x.
    ''' </summary>
    Function SectionVerticesHS(ByVal xc, ByVal yc, ByVal zc, ByVal Bx, ByVal By, ByVal tx, ByVal ty, Optional ByVal thetax = 0, Optional ByVal thetay = 0, Optional ByVal thetaz = 0)
        Dim vertices(35) As Single
        vertices(0) = xc - By / 2
        vertices(1) = yc - Bx / 2
        vertices(2) = zc
        vertices(3) = xc + By / 2
        vertices(4) = yc - Bx / 2
        vertices(5) = zc
        vertices(6) = xc - By / 2
        vertices(7) = yc - Bx / 2 + tx
        vertices(8) = zc
        vertices(9) = xc - By / 2 + ty
        vertices(10) = yc - Bx / 2 + tx
        vertices(11) = zc

        vertices(12) = xc + By / 2 - ty
        vertices(13) = yc - Bx / 2 + tx
        vertices(14) = zc
        vertices(15) = xc + By / 2
        vertices(16) = yc - Bx / 2 + tx
        vertices(17) = zc
        vertices(18) = xc - By / 2
        vertices(19) = yc + Bx / 2 - tx
        vertices(20) = zc
        vertices(21) = xc - By / 2 + ty
        vertices(22) = yc + Bx / 2 - tx
        vertices(23) = zc

        vertices(24) = xc + By / 2 - ty
        vertices(25) = yc + Bx / 2 - tx
        vertices(26) = zc
        vertices(27) = xc + By / 2
        vertices(28) = yc + Bx / 2 - ty
        vertices(29) = zc
        vertices(30) = xc - By / 2
        vertices(31) = yc + Bx / 2
        vertices(32) = zc
        vertices(33) = xc + By / 2
        vertices(34) = yc + Bx / 2
        vertices(35) = zc

        'rotation
        Dim count As Double = vertices.Count / 3
        Dim j As Double = 1
        Do Until j > count
            Me.rotatePoint(vertices(3 * (j - 1)), vertices(3 * (j - 1) + 1), vertices(3 * (j - 1) + 2), xc, yc, zc, thetax, thetay, thetaz)
            j += 1
        Loop
        Return vertices
    End Function
    ''' <summary>
    ''' Four wall quads around the hole: bottom 0-1-5-2, top 6-9-11-10, left 2-3-7-6, right 4-5-9-8.
    ''' </summary>
    Function SectionIndicesHS(ByVal vertexId)
        Dim indices(15) As Integer
        indices(0) = vertexId + 0
        indices(1) = vertexId + 1
        indices(2) = vertexId + 5
        indices(3) = vertexId + 2
        indices(4) = vertexId + 6
        indices(5) = vertexId + 9
        indices(6) = vertexId + 11
        indices(7) = vertexId + 10
        indices(8) = vertexId + 2
        indices(9) = vertexId + 3
        indices(10) = vertexId + 7
        indices(11) = vertexId + 6
        indices(12) = vertexId + 4
        indices(13) = vertexId + 5
        indices(14) = vertexId + 9
        indices(15) = vertexId + 8
        Return indices
    End Function
    ''' <summary>
    ''' Shading follows sin(i*PI/12) over the 12 vertices, adding 0 to 0.1 to the base grey for
    ''' either value of color.
    ''' </summary>
    Function SectionColorsHS(ByVal color)
        Dim colors(35) As Single
        If color = 0 Then
            For i = 1 To 12
                colors(3 * i - 3) = 0.4117647058823529 + Sin(i * PI / 12) * 0.1
                colors(3 * i - 2) = 0.4117647058823529 + Sin(i * PI / 12) * 0.1
                colors(3 * i - 1) = 0.4117647058823529 + Sin(i * PI / 12) * 0.1
            Next i
        Else
            For i = 1 To 12
                colors(3 * i - 3) = 0.4117647058823529 + Sin(i * PI / 12) * 0.1
                colors(3 * i - 2) = 0.4117647058823529 + Sin(i * PI / 12) * 0.1
                colors(3 * i - 1) = 0.4117647058823529 + Sin(i * PI / 12) * 0.1

            Next i
        End If
        Return colors
    End Function
    ''' <summary>
    ''' With outer and inner walls, the result is eight quads.
    ''' </summary>
    Function SideIndicesHS(ByVal vertexId)
        ' h = 12 reaches the same vertex of the previous section. Quads run along the outer edges
        ' 0–1, 0–10, 1–11 and 10–11 and the inner edges 3–4, 7–8, 3–7 and 4–8.
        Dim h = 12
        Dim indices(31) As Integer
        indices(0) = vertexId
        indices(1) = vertexId + 1
        indices(2) = vertexId + 1 - h
        indices(3) = vertexId - h
        indices(4) = vertexId
        indices(5) = vertexId + 10
        indices(6) = vertexId + 10 - h
        indices(7) = vertexId - h
        indices(8) = vertexId + 1
        indices(9) = vertexId + 11
        indices(10) = vertexId + 11 - h
        indices(11) = vertexId + 1 - h
        indices(12) = vertexId + 10
        indices(13) = vertexId + 11
        indices(14) = vertexId + 11 - h
        indices(15) = vertexId + 10 - h
        indices(16) = vertexId + 3
        indices(17) = vertexId + 4
        indices(18) = vertexId + 4 - h
        indices(19) = vertexId + 3 - h
        indices(20) = vertexId + 7
        indices(21) = vertexId + 8
        indices(22) = vertexId + 8 - h
        indices(23) = vertexId + 7 - h
        indices(24) = vertexId + 3
        indices(25) = vertexId + 7
        indices(26) = vertexId + 7 - h
        indices(27) = vertexId + 3 - h
        indices(28) = vertexId + 4
        indices(29) = vertexId + 8
        indices(30) = vertexId + 8 - h
        indices(31) = vertexId + 4 - h
        Return indices
    End Function
    ''' <summary>
    ''' Eight line pairs: the outer square 0-1, 0-10, 1-11 and 10-11, then the hole 3-4, 3-7, 4-8
    ''' and 7-8.
    ''' </summary>
    Function WireIndicesHS(ByVal vertexId)
        Dim indices(15) As Integer
        indices(0) = vertexId + 0
        indices(1) = vertexId + 1
        indices(2) = vertexId + 0
        indices(3) = vertexId + 10
        indices(4) = vertexId + 1
        indices(5) = vertexId + 11
        indices(6) = vertexId + 10
        indices(7) = vertexId + 11

        indices(8) = vertexId + 3
        indices(9) = vertexId + 4
        indices(10) = vertexId + 3
        indices(11) = vertexId + 7
        indices(12) = vertexId + 4
        indices(13) = vertexId + 8
        indices(14) = vertexId + 7
        indices(15) = vertexId + 8

        Return indices
    End Function
    ''' <summary>
    ''' All zero, so the wireframe is black.
    ''' </summary>
    Function WireColorsHS()
        Dim colors(35) As Single
        For i = 1 To 12
            colors(3 * i - 3) = 0
            colors(3 * i - 2) = 0
            colors(3 * i - 1) = 0

        Next i
        Return colors
    End Function
    ''' <summary>
    ''' Eight lines, one from each outer and hole corner to the same corner 12 vertices earlier in
    ''' the previous section.
    ''' </summary>
    Function WireSideIndicesHS(ByVal vertexId)
        Dim h = 12
        Dim indices(15) As Integer
        indices(0) = vertexId
        indices(1) = vertexId - h
        indices(2) = vertexId + 1
        indices(3) = vertexId + 1 - h
        indices(4) = vertexId + 10
        indices(5) = vertexId + 10 - h
        indices(6) = vertexId + 11
        indices(7) = vertexId + 11 - h
        indices(8) = vertexId + 3
        indices(9) = vertexId + 3 - h
        indices(10) = vertexId + 4
        indices(11) = vertexId + 4 - h
        indices(12) = vertexId + 7
        indices(13) = vertexId + 7 - h
        indices(14) = vertexId + 8
        indices(15) = vertexId + 8 - h

        Return indices
    End Function
    Function DrawSection3Dbeam(ByVal Bf, ByVal D, ByVal tf, ByVal tw, ByVal xc, ByVal yc, ByVal zc, ByVal vertexId, ByVal connectWithPrevious, ByVal thetax, ByVal thetay, ByVal thetaz, ByVal wireOffset, Optional ByVal color = 0)
        Dim S As New SectionGraphicsStorage

        'prepare data for graphics representation
        S.Sectionvertices = SectionVerticesbeam(xc, yc, zc, Bf, D, tf, tw, thetax, thetay, thetaz)
        S.Wirevertices = SectionVerticesbeam(xc, yc, zc, Bf, D, tf, tw, thetax, thetay, thetaz)
        S.Sectionindices = SectionIndicesbeam(vertexId)
        S.Sectioncolors = SectionColorsbeam(color)
        S.Wireindices = WireIndicesbeam(vertexId)
        S.Wirecolors = WireColorsbeam()
        If connectWithPrevious Then
            S.SideIndices = SideIndicesbeam(vertexId)
            S.WireSideIndices = WireSideIndicesbeam(vertexId)
        End If

        S.renderingstyle = 0
        Return S
    End Function
    Function SectionVerticesbeam(ByVal xc, ByVal yc, ByVal zc, ByVal Bf, ByVal D, ByVal tf, ByVal tw, Optional ByVal thetax = 0, Optional ByVal thetay = 0, Optional ByVal thetaz = 0)
        Dim vertices(35) As Single

        vertices(0) = xc - Bf / 2
        vertices(1) = yc - D / 2
        vertices(2) = zc
        vertices(3) = xc + Bf / 2
        vertices(4) = yc - D / 2
        vertices(5) = zc
        vertices(6) = xc + Bf / 2
        vertices(7) = yc - D / 2 + tf
        vertices(8) = zc
        vertices(9) = xc + tw / 2
        vertices(10) = yc - D / 2 + tf
        vertices(11) = zc

        vertices(12) = xc + tw / 2
        vertices(13) = yc + D / 2 - tf
        vertices(14) = zc
        vertices(15) = xc + Bf / 2
        vertices(16) = yc + D / 2 - tf
        vertices(17) = zc
        vertices(18) = xc + Bf / 2
        vertices(19) = yc + D / 2
        vertices(20) = zc
        vertices(21) = xc - Bf / 2
        vertices(22) = yc + D / 2
        vertices(23) = zc

        vertices(24) = xc - Bf / 2
        vertices(25) = yc + D / 2 - tf
        vertices(26) = zc
        vertices(27) = xc - tw / 2
        vertices(28) = yc + D / 2 - tf
        vertices(29) = zc
        vertices(30) = xc - tw / 2
        vertices(31) = yc + -D / 2 + tf
        vertices(32) = zc
        vertices(33) = xc - Bf / 2
        vertices(34) = yc + -D / 2 + tf
        vertices(35) = zc

        'rotation
        Dim count As Double = vertices.Count / 3
        Dim j As Double = 1
        Do Until j > count
            Me.rotatePoint(vertices(3 * (j - 1)), vertices(3 * (j - 1) + 1), vertices(3 * (j - 1) + 2), xc, yc, zc, thetax, thetay, thetaz)
            j += 1
        Loop
        Return vertices
    End Function
    ''' <summary>
    ''' Three quads: bottom flange 0-1-2-11, web 10-3-4-9, top flange 8-5-6-7.
    ''' </summary>
    Function SectionIndicesbeam(ByVal vertexId)
        Dim indices(11) As Integer
        indices(0) = vertexId + 0
        indices(1) = vertexId + 1
        indices(2) = vertexId + 2
        indices(3) = vertexId + 11
        indices(4) = vertexId + 10
        indices(5) = vertexId + 3
        indices(6) = vertexId + 4
        indices(7) = vertexId + 9
        indices(8) = vertexId + 8
        indices(9) = vertexId + 5
        indices(10) = vertexId + 6
        indices(11) = vertexId + 7

        Return indices
    End Function
    ''' <summary>
    ''' Same sine shading as the hollow square, over 12 vertices.
    ''' </summary>
    Function SectionColorsbeam(ByVal color)
        Dim colors(35) As Single
        If color = 0 Then
            For i = 1 To 12
                colors(3 * i - 3) = 0.4117647058823529 + Sin(i * PI / 12) * 0.1
                colors(3 * i - 2) = 0.4117647058823529 + Sin(i * PI / 12) * 0.1
                colors(3 * i - 1) = 0.4117647058823529 + Sin(i * PI / 12) * 0.1
            Next i
        Else
            For i = 1 To 12
                colors(3 * i - 3) = 0.4117647058823529 + Sin(i * PI / 12) * 0.1
                colors(3 * i - 2) = 0.4117647058823529 + Sin(i * PI / 12) * 0.1
                colors(3 * i - 1) = 0.4117647058823529 + Sin(i * PI / 12) * 0.1

            Next i
        End If
        Return colors
    End Function
    ''' <summary>
    ''' Twelve quads, one for each outline edge i to i+1 with 11 wrapping to 0, joined to the same
    ''' edge 12 vertices back.
    ''' </summary>
    Function SideIndicesbeam(ByVal vertexId)
        Dim h = 12
        Dim indices(47) As Integer
        indices(0) = vertexId
        indices(1) = vertexId + 1
        indices(2) = vertexId + 1 - h
        indices(3) = vertexId - h
        indices(4) = vertexId + 1
        indices(5) = vertexId + 2
        indices(6) = vertexId + 2 - h
        indices(7) = vertexId + 1 - h
        indices(8) = vertexId + 2
        indices(9) = vertexId + 3
        indices(10) = vertexId + 3 - h
        indices(11) = vertexId + 2 - h
        indices(12) = vertexId + 3
        indices(13) = vertexId + 4
        indices(14) = vertexId + 4 - h
        indices(15) = vertexId + 3 - h
        indices(16) = vertexId + 4
        indices(17) = vertexId + 5
        indices(18) = vertexId + 5 - h
        indices(19) = vertexId + 4 - h
        indices(20) = vertexId + 5
        indices(21) = vertexId + 6
        indices(22) = vertexId + 6 - h
        indices(23) = vertexId + 5 - h
        indices(24) = vertexId + 6
        indices(25) = vertexId + 7
        indices(26) = vertexId + 7 - h
        indices(27) = vertexId + 6 - h
        indices(28) = vertexId + 7
        indices(29) = vertexId + 8
        indices(30) = vertexId + 8 - h
        indices(31) = vertexId + 7 - h
        indices(32) = vertexId + 8
        indices(33) = vertexId + 9
        indices(34) = vertexId + 9 - h
        indices(35) = vertexId + 8 - h
        indices(36) = vertexId + 9
        indices(37) = vertexId + 10
        indices(38) = vertexId + 10 - h
        indices(39) = vertexId + 9 - h
        indices(40) = vertexId + 10
        indices(41) = vertexId + 11
        indices(42) = vertexId + 11 - h
        indices(43) = vertexId + 10 - h
        indices(44) = vertexId + 11
        indices(45) = vertexId
        indices(46) = vertexId - h
        indices(47) = vertexId + 11 - h
        Return indices
    End Function
    ''' <summary>
    ''' Twelve line pairs that close the outline from vertex 11 back to 0.
    ''' </summary>
    Function WireIndicesbeam(ByVal vertexId)
        Dim indices(23) As Integer
        indices(0) = vertexId + 0
        indices(1) = vertexId + 1
        indices(2) = vertexId + 1
        indices(3) = vertexId + 2
        indices(4) = vertexId + 2
        indices(5) = vertexId + 3

        indices(6) = vertexId + 3
        indices(7) = vertexId + 4
        indices(8) = vertexId + 4
        indices(9) = vertexId + 5
        indices(10) = vertexId + 5
        indices(11) = vertexId + 6
        indices(12) = vertexId + 6
        indices(13) = vertexId + 7
        indices(14) = vertexId + 7
        indices(15) = vertexId + 8
        indices(16) = vertexId + 8
        indices(17) = vertexId + 9
        indices(18) = vertexId + 9
        indices(19) = vertexId + 10
        indices(20) = vertexId + 10
        indices(21) = vertexId + 11
        indices(22) = vertexId + 11
        indices(23) = vertexId + 0

        Return indices
    End Function
    ''' <summary>
    ''' All zero, so the wireframe is black.
    ''' </summary>
    Function WireColorsbeam()
        Dim colors(35) As Single
        For i = 1 To 12
            colors(3 * i - 3) = 0
            colors(3 * i - 2) = 0
            colors(3 * i - 1) = 0

        Next i
        Return colors
    End Function
    ''' <summary>
    ''' Twelve lines, each joining an outline vertex to its match in the previous section.
    ''' </summary>
    Function WireSideIndicesbeam(ByVal vertexId)
        Dim h = 12
        Dim indices(23) As Integer
        indices(0) = vertexId
        indices(1) = vertexId - h
        indices(2) = vertexId + 1
        indices(3) = vertexId + 1 - h
        indices(4) = vertexId + 2
        indices(5) = vertexId + 2 - h
        indices(6) = vertexId + 3
        indices(7) = vertexId + 3 - h
        indices(8) = vertexId + 4
        indices(9) = vertexId + 4 - h
        indices(10) = vertexId + 5
        indices(11) = vertexId + 5 - h
        indices(12) = vertexId + 6
        indices(13) = vertexId + 6 - h
        indices(14) = vertexId + 7
        indices(15) = vertexId + 7 - h
        indices(16) = vertexId + 8
        indices(17) = vertexId + 8 - h
        indices(18) = vertexId + 9
        indices(19) = vertexId + 9 - h
        indices(20) = vertexId + 10
        indices(21) = vertexId + 10 - h
        indices(22) = vertexId + 11
        indices(23) = vertexId + 11 - h

        Return indices
    End Function
    ''' <summary>
    ''' Rotates a point in place through its ByRef arguments: about z, then x, then y, by angles in
    ''' radians. Changing the order would change the result, because rotations do not commute.
    ''' </summary>
    Sub rotatePoint(ByRef x, ByRef y, ByRef z, ByVal xc, ByVal yc, ByVal zc, ByVal thetax, ByVal thetay, ByVal thetaz)
        'we assume that the center of rotation is (0,0,0)
        x -= xc
        y -= yc
        z -= zc
        Dim A, B As Single
        ' Zero angles are skipped. thetaz=PI/2 takes the offset (1,0,0) to (0,1,0).
        If thetaz <> 0 Then
            A = x * Cos(thetaz) - y * Sin(thetaz)
            B = x * Sin(thetaz) + y * Cos(thetaz)
            x = A
            y = B
        End If
        Dim C As Single
        If thetax <> 0 Then
            B = y * Cos(thetax) - z * Sin(thetax)
            C = y * Sin(thetax) + z * Cos(thetax)
            z = C
            y = B
        End If
        If thetay <> 0 Then
            C = z * Cos(thetay) - x * Sin(thetay)
            A = z * Sin(thetay) + x * Cos(thetay)
            x = A
            z = C
        End If
        x += xc
        y += yc
        z += zc
    End Sub

    ''' <summary>
    ''' Weight per length of the full grout disk (not net of steel) plus the steel area times the
    ''' unit weight of the first steel material.
    ''' </summary>
    Overrides Function getMass()
        Dim Vol As Double = Math.PI * D ^ 2 / 4 * ModMain.Concrete(ConcreteId).g + ModMain.Steel(0).g * steelbeam.A
        ' Divided by the product of the first design section's Water.Height and ConvG.
        Return Vol / (MOD_3D_Project.DesignSections(0).Water.Height * MOD_3D_Project.DesignSections(0).ProjectInfo.ConvG)
    End Function
    ''' <summary>
    ''' Writes the materials and the fiber section for this segment, then advances both id counters
    ''' by reference. The caller's next section therefore gets new ids.
    ''' </summary>
    Sub GenerateSection(ByRef sectionId As Integer, ByRef materialId As Integer)
        Dim convx4 As Double = MOD_3D_Project.GeneralInfo().ConvDX ^ 4
        Dim convx2 As Double = MOD_3D_Project.GeneralInfo().ConvDX ^ 2
        Dim cx As Double = MOD_3D_Project.GeneralInfo().ConvDX
        Dim convE As Double
        ' With UnitSystem 1 the stress factor is 1/ConvDX^2. Otherwise the project's ConvE is
        ' used. The same factor scales Fy, Fc and both moduli.
        If MOD_3D_Project.GeneralInfo().UnitSystem = 1 Then
            convE = 1 / MOD_3D_Project.GeneralInfo().ConvDX ^ 2
        Else
            convE = MOD_3D_Project.GeneralInfo().ConvE
        End If
        Dim ce As Double = convE
        ' With percentage 1 and no tapering, getSteelSection returns steelbeam itself.
        Dim steel1 As SteelBeamXml.SteelBeamSection = getSteelSection(1, 0)
        ' The local D shadows the field, so D below means the grout diameter, unconverted.
        Dim D As Single = Me.D
        Dim ConcMatid As Integer = ConcreteId
        'determine material data
        Dim steel01 As New steel01 With {
            .id = materialId
        }

        ' Steel gets materialId, plain concrete materialId+1, and the Type-specific concrete below
        ' materialId+2.
        steel01.inputsteel(steel1.Fy * ce, steel1.E * convE)
        steel01.printmaterial(steel01.id)

        Dim concPopovic As New concPopovic With {
                .id = materialId + 1
            }
        concPopovic.inputconcrete(ModMain.Concrete(ConcMatid).Fc * ce, 0.002, ModMain.Concrete(ConcMatid).E * convE)
        concPopovic.printmaterial(concPopovic.id)

        'define the number of fibers
        Dim fibers As New List(Of InelasticSection)

        If steel1.Type = 1 Then
            'inelastic steel beam with confinement
            Dim ConcLC As New concLiangCir With {
                    .id = materialId + 2
                }
            ConcLC.inputconfinedConcrete(ModMain.Concrete(ConcMatid).Fc * ce, 0.002, ModMain.Concrete(ConcMatid).E * convE, steel1.Fy * ce, steel1.Type, steel1.D * cx, steel1.tP * cx)

            'do the cross sectional analysis and extract the elastic rigidities
            fibers.Add(New SteelPipe)
            ' Arguments are inner diameter, outer diameter, steel E, converted grout diameter and
            ' concrete E, all in analysis units.
            fibers(fibers.Count - 1).inputSteelPipe(steel01.id, ConcLC.id, concPopovic.id, (steel1.D - 2 * steel1.tP) * cx, steel1.D * cx, steel1.E * convE, D * cx, ModMain.Concrete(ConcMatid).E * convE)

        ElseIf steel1.Type = 2 Then


            Dim ConcLC As New ConcLiangRec With {
                    .id = materialId + 2
                }
            ConcLC.inputconfinedConcrete(ModMain.Concrete(ConcMatid).Fc * ce, 0.002, ModMain.Concrete(ConcMatid).E * convE, steel1.Fy * ce, steel1.Type, steel1.D * cx, steel1.tP * cx)


            'do the cross sectional analysis and extract the elastic rigidities
            fibers.Add(New SteelHollowSquare)
            fibers(fibers.Count - 1).inputSteelHollowSquare(steel01.id, ConcLC.id, concPopovic.id, steel1.D * cx, steel1.tP * cx, steel1.E * convE, D * cx, ModMain.Concrete(ConcMatid).E * convE)


        ElseIf steel1.Type = 0 Then
            Dim concretefiber As New concPopovic With {
                    .id = materialId + 2
            }
            concretefiber.inputconcrete(ModMain.Concrete(ConcMatid).Fc * ce, 0.002, ModMain.Concrete(ConcMatid).E * convE)
            fibers.Add(New steelIbeam)
            fibers(fibers.Count - 1).inputSteelIbeam(steel01.id, concretefiber.id, concPopovic.id, steel1.bf * cx, steel1.tf * cx, steel1.D * cx, steel1.tw * cx, steel1.E * convE, steel1.J, steel1.Iyy, D * cx, ModMain.Concrete(ConcMatid).E * convE)
        End If

        ' Torsion value passed with the section: the steel term uses J, the concrete term
        ' PI*D^4/64 of the grout, and each is divided by its own fixed factor.
        Dim g As Double = steel1.E * convE / 1.6 * steel1.J
        g += ModMain.Concrete(ConcMatid).E * convE / 1.4 * (PI * D ^ 4 / 64)
        fibers(fibers.Count - 1).PrintSection(sectionId, g)
        ' Keeps the id under which this section was written before the counter moves on.
        OpenseesSectionid = sectionId
        sectionId += 1
        ' Three material ids are used per section, so the next call starts after materialId+2.
        materialId += 3

    End Sub

End Class
