Imports System.Xml
Partial Module SectionModule
Partial Public Class ConcreteSection
	Public Name As String
	Public Section As String
	Public Type As Integer  '0 for Rectangular, 1 for Circular, 2 for Wall, 3 for Tsection
	Public IsEnabled As Boolean
	Public IsFlipped As Boolean
	Public Section_close_to_edge As Boolean 'will be used for slabs to select punching shear distance etc
	Public Section_At_top_of_column As Boolean 'will be used for slabs
	Public Const ClearanceTypeFixed As Integer = 0
	Public MyColor As Color
	Public ElasticModulus As Double 'Modulus of elasticity
	Public MomentOfInertiaX, InertiaY, Area As Double 'Area as Area
	Public FlangeThickness, WebThickness, FlangeWidth, Dinside, Height As Double '(cm,cm,cm) (for now refers only to Tshaped section) Height: Overall depth of T section
	Public RStop(), RSbot(), RSleft(), RSright() As RebarGroup 'reinforcement rebars from the 4 sides
	Public NbarsColumnRequired As Integer  'For example in case of a corner column with bars on the sides
	Public N_stirrup_legs As Double  'NUMBER OF LEGS IN STIRRUPS, WHICH IS A USER INPUT. DOES NOT NECESSARILY MEAN THE MINIMUM REQUIRES LEGS.
	Public Theta As Double  'angle of repose
	Public Alpha As Double
	Public Position As Integer  'The position of the section if we have a subassemblage for solver...
	Public reinf_pos As Integer  'The position of the reinforcemt set
	Public ReinforcementIsDefined As Boolean 'says if the reinforcement has been defined
	Public UseMultipleLayers As Boolean 'will be used by Moment-Curvature code that uses websections
	Public nLtop As Integer 'number of top layers if bending axis does not pass through section centroid
	'Loads related to software
	Public Weight As Double  '(Kn) Alternative self weight of componenet (to be used instead of self weight, i.e. weight of concrete)
	'Below are parameters not used for simple reinforced sections, but are used in fiber sections
	Public ConcreteStrength, ConcreteDesignStrength, SteelYieldStrength, DesignSteelYield, Fall, Fmax, Mmax, omega As Double  'To be used as criteria in the future, right now they are just assigned into the core...But the best solution is that they be used not as criteria but by comparing the existing to required, stress/strain levels in the tables...
	'Parameters for design
	Public ShearRebar As SlabDesign.Rebar
	Public ShearSpacingVertical, ShearSpacingHorizontal, Sv_crit, Sh_crit As Double  'Vertical spacing of shear rebars and horizontal spacing (in case of multiple legs, in which case Sh<Sv)
	Public IsSpiral As Boolean
	Public Shear_Spacing, Shear_Spacing_Critical As Double 'The stirrup spacing that will be used by the software, for criticl and non-critical regions
	'Parameters used for solving problba
	Public ConcMatIndex As Integer
	Public RebarMatIndex As Integer
	Public TimberMatIndex As Integer
	Public TreatAsSlab As Boolean
	Public UseUserRebars As Boolean 'Use the reinforcement defined by the user instead of the default ductile reinforcement, either for slabs or for beams and columns
	'Attributes for a way of defining T sections
	Public Tsection_DefineSideBars As Boolean 'This is applicable to User rebars = Truue and Type=4, it will define the other layer of bars
	Public Tsection_RBside As SlabDesign.Rebar  'The rebars at each side during definition in case of a T section
	Public Tsection_RBspace As Double  'The space between the side rebars
	Public Tsection_HasInnerFlangeReinf As Boolean  'The web layers from both sides
	Public Tsection_UseWeb2ndLayer As Boolean 'Includes second section of side bars in the web
	Public HasSteelBeams As Boolean
	Public SteelSecHasConc As Boolean  'Says if the steel section has concrete around it
	Public UseGFRP As Boolean
	Public GFRPmatIndex As Integer 'Says what index of jacketing material is used in GFRP jacketing
	Public Const FirstLayer As Integer = 1
	Public Const ModeTwo As Integer = 2
	Public fiberReinfPercent As Double 'Says what percentage of fibers are used in concrete
	Public Shared Sub WriteArrayToXML(ByRef w As XmlWriter, ByRef cirSec() As ConcreteSection, ByRef names As String)
		w.WriteStartElement(names)
		w.WriteAttributeString("", "")
		Dim last As Integer = -1
		If cirSec IsNot Nothing Then
			last = cirSec.GetUpperBound(0)
		End If
		w.WriteElementString("Count", CStr(last))
		If last >= 0 Then
			For i As Integer = 0 To last
				If cirSec(i) Is Nothing Then
					cirSec(i) = New ConcreteSection(0)
				End If
				cirSec(i).WriteConcreteSectionToXML(w, i, "Concrete_Section")
			Next
		End If
		w.WriteEndElement()
	End Sub
	Public Sub WriteConcreteSectionToXML(ByRef w As XmlWriter, ByRef num As String, Optional ByRef nameRootElement As String = "Concrete_Section")
		w.WriteStartElement(nameRootElement)
		w.WriteAttributeString("", num)
		w.WriteElementString("Name", Name)                          'A name for the section, not used by solver, but could be used for simplicity
		w.WriteElementString("SectionID", Section)                  'If it the name of the section, like Rectangular, L-section, Rectangular hole, Rectangular with 2 holes, or a unique ID number
		w.WriteElementString("Type", CStr(Type))                    '0 for Rectangular, 1 for Circular, 2 for Wall, 3 for Tsection
		w.WriteElementString("TreatAsAbsoluteBeam", CStr(IsEnabled))   'will be used for supports
		w.WriteElementString("IsOneDirectionalSlab", CStr(IsFlipped))  'will be used in slab design
		w.WriteElementString("Section_close_to_edge", CStr(Section_close_to_edge)) 'will be used for slabs to select punching shear distance etc
		w.WriteElementString("Section_At_top_of_column", CStr(Section_At_top_of_column)) 'will be used for slabs
		w.WriteElementString("Color", CStr(MyColor.ToArgb))          'The color with which to show it...
		w.WriteElementString("ClearanceType", CStr(ClearanceType))  '0 for concentric cirular rebar and 1 for rectangular holes (rect. section)
		w.WriteElementString("E", CStr(ElasticModulus))                          'Modulus of elasticity
		w.WriteElementString("Ixx", CStr(MomentOfInertiaX))                      '(cm^4) Ixx is about Minor Axis if the section is defined as standing... for beams the minor is the vertical
		w.WriteElementString("Iyy", CStr(InertiaY))                      '(cm^4) Iyy is about Major Axis if the section is defined as standing... for beams the Major is the horizontal
		w.WriteElementString("A", CStr(Area))                          '(cm^2)
		w.WriteElementString("Tf", CStr(FlangeThickness))                          '(cm,cm,cm)
		w.WriteElementString("Tw", CStr(WebThickness))                          '(cm,cm,cm)
		w.WriteElementString("Bf", CStr(FlangeWidth))                          '(cm,cm,cm)
		w.WriteElementString("Dinside", CStr(Dinside))                '(cm,cm,cm)
		w.WriteElementString("H", CStr(Height))                          '(cm,cm,cm)
		'Reinf stuff
		WriteReinforcementSetsToXML(w, "RStop", "reinforcement_rebars_from_the_four_sides", RStop)
		WriteReinforcementSetsToXML(w, "RSbot", "reinforcement_rebars_from_the_four_sides", RSbot)
		WriteReinforcementSetsToXML(w, "RSleft", "reinforcement_rebars_from_the_four_sides", RSleft)
		WriteReinforcementSetsToXML(w, "RSright", "reinforcement_rebars_from_the_four_sides", RSright)
		w.WriteElementString("NbarsColumnRequired", CStr(NbarsColumnRequired))  'For example in case of a corner column with bars on the sides
		w.WriteElementString("N_stirrup_legs", CStr(N_stirrup_legs))  'NUMBER OF LEGS IN STIRRUPS, WHICH IS A USER INPUT. DOES NOT NECESSARILY MEAN THE MINIMUM REQUIRES LEGS.
		w.WriteElementString("Theta", CStr(Theta))                  'angle of repose
		w.WriteElementString("Alpha", CStr(Alpha))
		w.WriteElementString("Position", CStr(Position))        'The position of the section if we have a subassemblage for solver...
		w.WriteElementString("reinf_pos", CStr(reinf_pos))        'The position of the reinforcemt set
		w.WriteElementString("ReinforcementIsDefined", CStr(ReinforcementIsDefined))  'says if the reinforcement has been defined...
		w.WriteElementString("UseMultipleLayers", CStr(UseMultipleLayers))
		w.WriteElementString("nLayersTop", CStr(nLtop))
		w.WriteElementString("nLtop", CStr(nLtop))
		'Loads related to software
		w.WriteElementString("W", CStr(Weight))          '(Kn) Alternative self weight of componenet (to be used instead of self weight, i.e. weight of concrete)
		w.WriteElementString("Fc", CStr(ConcreteStrength))  'To be used as criteria in the future, right now they are just assigned into the core...But the best solution is that they be used not as criteria but by comparing the existing to required, stress/strain levels in the tables...
		w.WriteElementString("Fcd", CStr(ConcreteDesignStrength))  'To be used as criteria in the future, right now they are just assigned into the core...But the best solution is that they be used not as criteria but by comparing the existing to required, stress/strain levels in the tables...
		w.WriteElementString("Fy", CStr(SteelYieldStrength))  'To be used as criteria in the future, right now they are just assigned into the core...But the best solution is that they be used not as criteria but by comparing the existing to required, stress/strain levels in the tables...
		w.WriteElementString("Fyd", CStr(DesignSteelYield))  'To be used as criteria in the future, right now they are just assigned into the core...But the best solution is that they be used not as criteria but by comparing the existing to required, stress/strain levels in the tables...
		w.WriteElementString("Fall", CStr(Fall))  'To be used as criteria in the future, right now they are just assigned into the core...But the best solution is that they be used not as criteria but by comparing the existing to required, stress/strain levels in the tables...
		w.WriteElementString("Fmax", CStr(Fmax))  'To be used as criteria in the future, right now they are just assigned into the core...But the best solution is that they be used not as criteria but by comparing the existing to required, stress/strain levels in the tables...
		w.WriteElementString("Mmax", CStr(Mmax))  'To be used as criteria in the future, right now they are just assigned into the core...But the best solution is that they be used not as criteria but by comparing the existing to required, stress/strain levels in the tables...
		w.WriteElementString("omega", CStr(omega))  'To be used as criteria in the future, right now they are just assigned into the core...But the best solution is that they be used not as criteria but by comparing the existing to required, stress/strain levels in the tables...
		'Parameters for design
		SlabDesign.WriteRebarToXML(w, "Rv", ShearRebar, "Vertical_Reinf")
		w.WriteElementString("Sv", CStr(ShearSpacingVertical))              'Vertical spacing of shear rebars
		w.WriteElementString("Sh", CStr(ShearSpacingHorizontal))              'Horizontal spacing of shear rebars
		w.WriteElementString("Sv_crit", CStr(Sv_crit))              'Vertical spacing of shear rebars
		w.WriteElementString("Sh_crit", CStr(Sh_crit))              'Horizontal spacing of shear rebars
		w.WriteElementString("IsSpiral", CStr(IsSpiral))
		w.WriteElementString("Shear_Spacing", CStr(Shear_Spacing))  'The stirrup spacing that will be used by the software, for criticl and non-critical regions
		w.WriteElementString("Shear_Spacing_Critical", CStr(Shear_Spacing_Critical))  'The stirrup spacing that will be used by the software, for criticl and non-critical regions
		'Parameters used for solving problba
		w.WriteElementString("ConcMatIndex", CStr(ConcMatIndex))
		w.WriteElementString("RebarMatIndex", CStr(RebarMatIndex))
		w.WriteElementString("TimberMatIndex", CStr(TimberMatIndex))
		w.WriteElementString("TreatAsSlab", CStr(TreatAsSlab))
		w.WriteElementString("UseUserRebars", CStr(UseUserRebars))
		w.WriteStartElement("Reinforcement_Layers")
		w.WriteAttributeString("Type", "Array")
		Dim last As Integer = -1
		For Each u As ReinforcementLayer In UserRebars
			last += 1
			WriteReinforcementLayerToXML(w, last, u, "N_stirrup_legs")
		Next
		w.WriteEndElement()
		w.WriteElementString("Tsection_DefineSideBars", CStr(Tsection_DefineSideBars))  'This is applicable to User rebars = Truue and Type=4, it will define the other layer of bars
		SlabDesign.WriteRebarToXML(w, "Tsection_RBside", Tsection_RBside, "Tsection_rebars")
		w.WriteElementString("Tsection_RBspace", CStr(Tsection_RBspace))  'The space between the side rebars
		w.WriteElementString("Tsection_HasInnerFlangeReinf", CStr(Tsection_HasInnerFlangeReinf))  'The web layers from both sides
		WriteReinforcementLayerToXML(w, "Tsection_InnerFlange", Tsection_InnerFlange, "Tsection_InnerFlange_Layer")
		w.WriteElementString("Tsection_UseWeb2ndLayer", CStr(Tsection_UseWeb2ndLayer))
		WriteReinforcementLayerToXML(w, "Tsection_Web2ndLayer", Tsection_Web2ndLayer, "Tsection_Web2ndLayer_Layer")
		w.WriteElementString("HasSteelBeams", CStr(HasSteelBeams))
		w.WriteElementString("NumberOfSteelSec", CStr(SteelBeams.Count))
		w.WriteElementString("SteelSecHasConc", CStr(SteelSecHasConc))
		w.WriteElementString("UseFRP", CStr(UseGFRP))
		w.WriteElementString("FRPmatInd", CStr(GFRPmatIndex))
		Prestress.WriteXML(w, "Prestress_Parameters")
		If SteelBeams.Count > 0 Then
			For i As Integer = 0 To SteelBeams.Count - 1
				WritePositionedSteelBeamToXML(SteelBeams(i), w, i)
			Next
		End If
		w.WriteElementString("UseSingleLayer", CStr(UseSingleLayer))
		w.WriteElementString("UseFiberReinforcement", CStr(UseFiberReinforcement))
		w.WriteElementString("fiberReinfPercent", CStr(fiberReinfPercent))
		w.WriteElementString("Fe3", CStr(ElasticModulusSteel))
		w.WriteEndElement()
	End Sub
	Public Sub ReadConcreteSectionXML(ByRef node As XmlNode, Optional ByVal version As Object = Nothing)
		UserRebars.Clear()
		SteelBeams.Clear()
		For Each x As XmlNode In node.ChildNodes
			Select Case x.LocalName
				Case "Name" : Name = x.InnerText
				Case "SectionID" : Section = x.InnerText
				Case "Type" : Type = x.InnerText
				Case "TreatAsAbsoluteBeam" : IsEnabled = x.InnerText
				Case "IsOneDirectionalSlab" : IsFlipped = x.InnerText
				Case "Section_close_to_edge" : Section_close_to_edge = x.InnerText
				Case "Section_At_top_of_column" : Section_At_top_of_column = x.InnerText
				Case "Color" : MyColor = Color.FromArgb(CInt(x.InnerText))
				Case "ClearanceType" : ClearanceType = x.InnerText
				Case "E" : ElasticModulus = x.InnerText
				Case "Ixx" : MomentOfInertiaX = x.InnerText
				Case "Iyy" : InertiaY = x.InnerText
				Case "A" : Area = x.InnerText
				Case "Tf" : FlangeThickness = x.InnerText
				Case "Tw" : WebThickness = x.InnerText
				Case "Bf" : FlangeWidth = x.InnerText
				Case "Dinside" : Dinside = x.InnerText
				Case "H" : Height = x.InnerText
				Case "RStop" : ReadReinforcementSetsFromXML(x.ChildNodes, RStop)
				Case "RSbot" : ReadReinforcementSetsFromXML(x.ChildNodes, RSbot)
				Case "RSleft" : ReadReinforcementSetsFromXML(x.ChildNodes, RSleft)
				Case "RSright" : ReadReinforcementSetsFromXML(x.ChildNodes, RSright)
				Case "NbarsColumnRequired" : NbarsColumnRequired = x.InnerText
				Case "N_stirrup_legs" : N_stirrup_legs = x.InnerText
				Case "Theta" : Theta = x.InnerText
				Case "Alpha" : Alpha = x.InnerText
				Case "Position" : Position = x.InnerText
				Case "reinf_pos" : reinf_pos = x.InnerText
				Case "ReinforcementIsDefined" : ReinforcementIsDefined = x.InnerText
				Case "UseMultipleLayers" : UseMultipleLayers = x.InnerText
				Case "nLayersTop", "nLtop" : nLtop = x.InnerText
				Case "W" : Weight = x.InnerText
				Case "Fc" : ConcreteStrength = x.InnerText
				Case "Fcd" : ConcreteDesignStrength = x.InnerText
				Case "Fy" : SteelYieldStrength = x.InnerText
				Case "Fyd" : DesignSteelYield = x.InnerText
				Case "Fall" : Fall = x.InnerText
				Case "Fmax" : Fmax = x.InnerText
				Case "Mmax" : Mmax = x.InnerText
				Case "omega" : omega = x.InnerText
				Case "Vertical_Reinf" : SlabDesign.ReadRebarXML(x, ShearRebar)
				Case "Sv" : ShearSpacingVertical = x.InnerText
				Case "Sh" : ShearSpacingHorizontal = x.InnerText
				Case "Sv_crit" : Sv_crit = x.InnerText
				Case "Sh_crit" : Sh_crit = x.InnerText
				Case "IsSpiral" : IsSpiral = x.InnerText
				Case "Shear_Spacing" : Shear_Spacing = x.InnerText
				Case "Shear_Spacing_Critical" : Shear_Spacing_Critical = x.InnerText
				Case "ConcMatIndex" : ConcMatIndex = x.InnerText
				Case "RebarMatIndex" : RebarMatIndex = x.InnerText
				Case "TimberMatIndex" : TimberMatIndex = x.InnerText
				Case "TreatAsSlab" : TreatAsSlab = x.InnerText
				Case "UseUserRebars" : UseUserRebars = x.InnerText
				Case "Reinforcement_Layers"
					For Each r As XmlNode In x.ChildNodes
						UserRebars.Add(New ReinforcementLayer)
						SteelBeamHelpers.ReadReinforcementLayerXML(r, UserRebars(UserRebars.Count - 1))
					Next
				Case "Tsection_DefineSideBars" : Tsection_DefineSideBars = x.InnerText
				Case "Tsection_rebars" : SlabDesign.ReadRebarXML(x, Tsection_RBside)
				Case "Tsection_RBspace" : Tsection_RBspace = x.InnerText
				Case "Tsection_HasInnerFlangeReinf" : Tsection_HasInnerFlangeReinf = x.InnerText
				Case "Tsection_InnerFlange_Layer" : SteelBeamHelpers.ReadReinforcementLayerXML(x, Tsection_InnerFlange)
				Case "Tsection_UseWeb2ndLayer" : Tsection_UseWeb2ndLayer = x.InnerText
				Case "Tsection_Web2ndLayer_Layer" : SteelBeamHelpers.ReadReinforcementLayerXML(x, Tsection_Web2ndLayer)
				Case "HasSteelBeams" : HasSteelBeams = x.InnerText
				Case "SteelSecHasConc" : SteelSecHasConc = x.InnerText
				Case "UseFRP" : UseGFRP = x.InnerText
				Case "FRPmatInd" : GFRPmatIndex = x.InnerText
				Case "Prestress_Parameters" : Prestress.ReadXML(x.ChildNodes)
				Case "SteelBeamInSection"
					Dim oBeam As New PositionedSteelBeam With {.SteelSection = New SteelBeamXml.SteelBeamSection}
					ReadPositionedSteelBeamToXML(oBeam, x)
					SteelBeams.Add(oBeam)
				Case "UseSingleLayer" : UseSingleLayer = x.InnerText
				Case "UseFiberReinforcement" : UseFiberReinforcement = x.InnerText
				Case "fiberReinfPercent" : fiberReinfPercent = x.InnerText
				Case "Fe3" : ElasticModulusSteel = x.InnerText
			End Select
		Next
	End Sub
	Public Sub WritePositionedSteelBeamToXML(ByRef oBeam As PositionedSteelBeam, ByRef w As Xml.XmlWriter, ByRef onum As String)
		w.WriteStartElement("SteelBeamInSection")
		w.WriteAttributeString("", onum)
		w.WriteElementString("x", CStr(oBeam.CentroidX))
		w.WriteElementString("y", CStr(oBeam.CentroidY))
		w.WriteElementString("isFlipped", CStr(oBeam.IsInterior))
		SteelBeamXml.WriteSteelBeamToXML(oBeam.SteelSection, w, "0", "Steel_Beam")
		w.WriteEndElement()
	End Sub
	Public Sub ReadPositionedSteelBeamToXML(ByRef oBeam As PositionedSteelBeam, ByRef xmlnode As Xml.XmlNode)
		For Each p As Xml.XmlNode In xmlnode.ChildNodes
			Select Case p.LocalName
				Case "x"
					oBeam.CentroidX = p.InnerText
				Case "y"
					oBeam.CentroidY = p.InnerText
				Case "isFlipped"
					oBeam.IsInterior = p.InnerText
				Case "Steel_Beam"
					SteelBeamXml.ReadSteelBeamFromXML(oBeam.SteelSection, p)
			End Select
		Next
	End Sub
	Public Shared Sub ReadArrayXML(ByRef cirSecList As Xml.XmlNodeList, ByRef cirSec() As ConcreteSection)
		Dim last As Integer = -1
		cirSec = Nothing
		For Each n As Xml.XmlNode In cirSecList
			Select Case n.LocalName
				Case "Count"
					Dim nn As Integer = n.InnerText
					If nn >= 0 Then
						ReDim cirSec(nn)
					End If
				Case "Concrete_Section"
					last += 1
					cirSec(last) = New ConcreteSection(0)
					cirSec(last).ReadConcreteSectionXML(n, "")
			End Select
		Next
	End Sub
	Public Function ReturnNumberOfBars() As Integer
		Dim tbar As Integer
		If UseUserRebars Then
			For Each rr As ReinforcementLayer In UserRebars
				tbar = tbar + rr.nBars
			Next
			Return tbar
		End If
		If RStop IsNot Nothing Then
			For i As Integer = 0 To RStop.GetUpperBound(0)  'Steel area of reinforcement inside section
				tbar = tbar + RStop(i).Position2
			Next
		End If
		If Not Type = 1 Then
			If RSbot IsNot Nothing Then
				For i As Integer = 0 To RSbot.GetUpperBound(0)  'Steel area of reinforcement inside section
					tbar = tbar + RSbot(i).Position2
				Next
			End If
			If RSleft IsNot Nothing Then
				For i As Integer = 0 To RSleft.GetUpperBound(0)  'Steel area of reinforcement inside section
					tbar = tbar + RSleft(i).Position2
				Next
			End If
			If RSright IsNot Nothing Then
				For i As Integer = 0 To RSright.GetUpperBound(0)  'Steel area of reinforcement inside section
					tbar = tbar + RSright(i).Position2
				Next
			End If
		End If
		Return tbar
	End Function
End Class
End Module
