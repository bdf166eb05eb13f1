Partial Module CodeTables
    Partial Public Class HelixPlate 'helix plate
        ''' <summary>
        ''' Reads a plate from its XML element by matching each child's local name. Unknown children
        ''' are ignored, and absent ones leave their field unchanged. CDbl and CBool follow the
        ''' current culture and throw on text they cannot parse.
        ''' </summary>
        Sub ReadFromXML(ByRef xL As Xml.XmlNode)
            For Each xP As Xml.XmlNode In xL.ChildNodes
                Select Case xP.LocalName
                    Case "S" : Spacing = CDbl(xP.InnerText)
                    Case "Dhelix" : HelixDiameter = CDbl(xP.InnerText)
                    Case "Thelix" : HelixThickness = CDbl(xP.InnerText)
                    Case "Qs" : ShaftResistance = CDbl(xP.InnerText)
                    Case "QsAll" : QsAll = CDbl(xP.InnerText)
                    Case "AhelixEffective" : AhelixEffective = CDbl(xP.InnerText)
                    Case "Pitch" : Pitch = CDbl(xP.InnerText)
                    Case "IsConcrete" : IsConcrete = CBool(xP.InnerText)
                    ' The older Boolean Shape flag maps True to ShapeComposite and False to
                    ' ShapeCircular. If Shape1 is also present, whichever element comes later in
                    ' the file sets Shape.
                    Case "Shape"
                        Dim Cir As Boolean = CBool(xP.InnerText)
                        Shape = ShapeCircular
                        If Cir = True Then Shape = ShapeComposite
                    Case "Shape1" : Shape = CInt(xP.InnerText)
                    Case "H" : Height = CDbl(xP.InnerText)
                    Case "B" : Width = CDbl(xP.InnerText)
                    Case "Bext" : Bext = CDbl(xP.InnerText)
                End Select
            Next
        End Sub
        ''' <summary>
        ''' Copies every plate field into H2, creating it first when it is Nothing. Because H2 is
        ''' ByRef, the caller's variable then holds the new plate.
        ''' </summary>
        Sub CopyTo(ByRef H2 As HelixPlate)
            If H2 Is Nothing Then H2 = New HelixPlate
            With H2
                .Spacing = Spacing
                .HelixDiameter = HelixDiameter
                .HelixThickness = HelixThickness
                .ShaftResistance = ShaftResistance
                .QsAll = QsAll
                .AhelixEffective = AhelixEffective
                .Pitch = Pitch
                .IsConcrete = IsConcrete
                .Height = Height
                .Width = Width
                .Bext = Bext
                .Shape = Shape
            End With 'H2
        End Sub
        ''' <summary>
        ''' Returns the net plate area scaled by Span squared: the outline area for the plate's
        ''' shape minus the hole area. The hole is the full circle of shaft diameter ap unless
        ''' Aexist exceeds Epsilon, in which case Aexist is used. Example with Shape 0,
        ''' HelixDiameter 1, ap 0.25 and Span 1: π/4 × (1 − 0.0625) ≈ 0.7363. The result never drops
        ''' below Epsilon.
        ''' </summary>
        Function RecalculateArea(ByRef ap As Double, ByRef ref As ProjectInfoHelper.ProjectInfo2, Optional ByVal Aexist As Double = -1) As Double
            Dim Aout As Double
            Dim Aholes As Double = Math.PI / 4 * ap ^ 2 'full 
            If Aexist > Epsilon Then Aholes = Aexist
            Select Case Shape
                Case 0
                    Aout = (ref.Span ^ 2) * (Math.PI / 4 * (HelixDiameter ^ 2) - Aholes)
                Case ShapeSquare 'Rectangular
                    Aout = (HelixDiameter * Width - Aholes) * ref.Span ^ 2
                Case ShapeCircular
                    Aout = (HelixDiameter ^ 2 - Aholes) * ref.Span ^ 2
                Case ShapeComposite
                    Aout = (1 * (Bext + Width) * 0.5 * HelixDiameter - Aholes) * ref.Span ^ 2
            End Select
            Aout = Math.Max(Aout, Epsilon)
            ' Rounds to one digit more than the project precision. With Precision 2, 0.7363
            ' becomes 0.736.
            Aout = Math.Round(Aout, ref.Precision + 1)
            Return Aout
        End Function
        ''' <summary>
        ''' Returns the perimeter times Span: πD for Shape 0, D × Width for the square and circular
        ''' codes, and D × (Width + Bext) for composite. Any other shape gets Epsilon rather than
        ''' zero.
        ''' </summary>
        Function ReturnPerimeter(ByRef ref As ProjectInfoHelper.ProjectInfo2) As Double
            Select Case Shape
                Case 0
                    Return ref.Span * Math.PI * HelixDiameter
                Case ShapeSquare, ShapeCircular
                    Return HelixDiameter * Width * ref.Span
                Case ShapeComposite
                    Return (HelixDiameter * Width + HelixDiameter * Bext) * ref.Span
                Case Else
                    Return Epsilon
            End Select
        End Function
    End Class
    Partial Public Class HelicalAnchor
        Public Name As String
        Public Manufacturer As String
        Public Telephone As String
        Public WEB As String
        Public PipeDiameter As Double
        Public PipeThickness As Double
        Public CrossSectionArea As Double
        Public MomentOfInertia As Double
        Public SectionModulusX As Double
        Public PlasticModulusX As Double
        Public ElasticModulusXY As Double
        Public RadiusOfGyration As Double
        Public TorsionalConstant As Double
        Public YieldTorque As Double
        Public Tplastic As Double
        Public UseDifferentPlates As Boolean
        ''' <summary>
        ''' Holds the per-plate data. When UseDifferentPlates is False, the plate-count and
        ''' minimum-length methods read only Helices(0) and count it Nhelix times.
        ''' </summary>
        Public Helices() As HelixPlate
        Public Nhelix As Integer
        Public InitialOffset As Double
        Public YieldStrength As Double
        Public UltimateStrength As Double
        Public ElasticModulus As Double
        Public ConcreteStrength As Double 'concrete strength
        Public ConcreteModulus As Double
        Public TipCapacity As Double
        Public ShaftCapacity As Double 'Downward and upward
        Public TipStiffness As Double
        Public TorqueRating As Double
        Public HasMechanicalConnection As Boolean
        Public QyMechanical As Double
        Public PerimeterUser As Double
        Public SectionType As Integer
        Public HasExternalPipe As Boolean
        Public ExternalPipe As SectionProperties

        ''' <summary>
        ''' These are the codes stored in SectionType. GetSteelBeamForFEM also handles code 3.
        ''' </summary>
        Public Const SectionTubular As Integer = 0
        Public Const SectionSquare As Integer = 1
        Public Const SectionWideFlange As Integer = 2
        Public Attachments As New List(Of Attachment)
        Public PlateShape As Integer = 1
        Public HasExternalRC As Boolean = True
        Public ConcreteSection As New SectionModule.ConcreteSection(1)
        Public PrimaryEnvelope As New SectionAnalysis.SectionState
        Public SecondaryEnvelope As New SectionAnalysis.SectionState
        Public HasFins As Boolean
        Public CoatingModel As New PileFinModule.PileFinArrangement

        ''' <summary>
        ''' Minimum anchor length for the helix arrangement: the initial offset plus the spacings of the
        ''' plates after the first (all plates with different plates, plate 0's spacing otherwise).
        ''' </summary>
        Public Function Return_MinFixedLength() As Double
            ' If Helices is empty, indexing it raises an error, and Resume Next skips that
            ' statement, leaving minL at InitialOffset. Example without different plates:
            ' InitialOffset 2, Nhelix 3 and spacing 1.5 give 2 + 2 × 1.5 = 5.
            On Error Resume Next
            Dim minL As Double = InitialOffset
            If UseDifferentPlates Then
                If Nhelix > 1 Then
                    ' The loop starts at index 1, so plate 0's own spacing is never added.
                    For i As Integer = 1 To Helices.GetUpperBound(0)
                        minL = minL + Helices(i).Spacing
                    Next
                End If
            Else
                minL = minL + (Nhelix - 1) * Helices(0).Spacing
            End If
            Return minL
        End Function
        ''' <summary>
        ''' Builds a default anchor: a tubular section with no plates yet (Helices is a zero-length
        ''' array) and UseDifferentPlates on. PerimeterUser starts at 4.069 × 10 = 40.69. The
        ''' concrete section area is 10 × 3.06² / 15 ≈ 6.24.
        ''' </summary>
        Sub New()
            Name = String.Empty
            Manufacturer = String.Empty
            Telephone = String.Empty
            WEB = String.Empty
            PipeDiameter = 4.069
            PipeThickness = 0.017
            SectionType = SectionTubular
            ReDim Helices(-1)
            UseDifferentPlates = True
            YieldStrength = 98.0 'mpa
            TipCapacity = 359.0 'kN
            ShaftCapacity = 87.0 'kN
            TipStiffness = 85.0
            TorqueRating = 15.0
            HasMechanicalConnection = True
            QyMechanical = 8.0
            PerimeterUser = PipeDiameter * 10
            ConcreteSection = New SectionModule.ConcreteSection(1)
            ConcreteSection.Height = 3.06
            ConcreteSection.Area = 10 * ConcreteSection.Height ^ 2 / 15
            ConcreteSection.MomentOfInertiaX = StrutFunctions.PipeI(ConcreteSection.Height, ConcreteSection.Height / 11, 15)
            ConcreteSection.Name = "280/280/1.70"
            ConcreteSection.ConcMatIndex = 1
            ConcreteSection.RebarMatIndex = 1
            ConcreteSection.nLbot = 17
            ConcreteSection.nLtop = 17
            ConcreteSection.Type = 15
        End Sub

        ''' <summary>
        ''' Counts plates from the array length when plates differ, otherwise from Nhelix whatever
        ''' the array holds.
        ''' </summary>
        Function GetNumberOfPlates() As Integer
            If UseDifferentPlates Then
                Return Helices.GetUpperBound(0) + 1
            Else
                Return Nhelix
            End If
        End Function

        ''' <summary>
        ''' Returns one less than GetNumberOfPlates. Helices.Count is the LINQ count of the array,
        ''' equal to its length. With different plates and an empty array it returns -1, so loops up
        ''' to this value run zero times.
        ''' </summary>
        Function NumberOfHelixPlatesZeroBased() As Integer
            If UseDifferentPlates Then
                Return Helices.Count - 1
            Else
                Return Nhelix - 1
            End If
        End Function
        ''' <summary>
        ''' Fills only Type and D. Tubular sections map to type 1, and square sections and code 3
        ''' map to a box. SectionWideFlange and other codes get a section with its default Type and
        ''' D.
        ''' </summary>
        Function GetSteelBeamForFEM() As SteelBeamXml.SteelBeamSection
            Dim temp As New SteelBeamXml.SteelBeamSection
            If SectionType = SectionTubular Then
                temp.Type = 1
                temp.D = PipeDiameter
            ElseIf SectionType = SectionSquare Then
                temp.Type = SteelBeamXml.SteelBeamSection.Profile.box
                temp.D = PipeDiameter
            ElseIf SectionType = 3 Then
                temp.Type = SteelBeamXml.SteelBeamSection.Profile.box
                temp.D = PipeDiameter
            End If
            Return temp
        End Function
        ''' <summary>
        ''' Deep-copies H1 into H2, which must already exist. Plates become new HelixPlate objects
        ''' filled through CopyTo, and attachments are rebuilt in the current unit system. The
        ''' concrete section is copied through its own Copy, and the coating model is cloned.
        ''' ExternalPipe is assigned directly.
        ''' </summary>
        Function Copy(ByVal H1 As HelicalAnchor, ByRef H2 As HelicalAnchor)
            With H2
                .Name = H1.Name
                .Manufacturer = H1.Manufacturer
                .Telephone = H1.Telephone
                .WEB = H1.WEB
                .PipeDiameter = H1.PipeDiameter
                .PipeThickness = H1.PipeThickness
                .CrossSectionArea = H1.CrossSectionArea
                .MomentOfInertia = H1.MomentOfInertia
                .SectionModulusX = H1.SectionModulusX
                .ElasticModulusXY = H1.ElasticModulusXY
                .PlasticModulusX = H1.PlasticModulusX
                .RadiusOfGyration = H1.RadiusOfGyration
                .TorsionalConstant = H1.TorsionalConstant
                .YieldTorque = H1.YieldTorque
                .Tplastic = H1.Tplastic
                .UseDifferentPlates = H1.UseDifferentPlates
                .Nhelix = H1.Nhelix
                .InitialOffset = H1.InitialOffset
                .YieldStrength = H1.YieldStrength
                .UltimateStrength = H1.UltimateStrength
                .ElasticModulus = H1.ElasticModulus
                .TipCapacity = H1.TipCapacity
                .ShaftCapacity = H1.ShaftCapacity
                .TipStiffness = H1.TipStiffness
                .TorqueRating = H1.TorqueRating
                .SectionType = H1.SectionType
                .ConcreteStrength = H1.ConcreteStrength
                .ConcreteModulus = H1.ConcreteModulus
                .HasMechanicalConnection = H1.HasMechanicalConnection
                .QyMechanical = H1.QyMechanical
                .PerimeterUser = H1.PerimeterUser
                .HasExternalPipe = H1.HasExternalPipe
                .ExternalPipe = H1.ExternalPipe
                .PlateShape = H1.PlateShape
                Dim cy As Integer = H1.Helices.GetUpperBound(0)
                ReDim Preserve .Helices(cy)
                For t = 0 To cy 'zero based
                    .Helices(t) = New HelixPlate
                    H1.Helices(t).CopyTo(.Helices(t))
                Next
                ' H2's existing attachments are cleared first, so H2 ends with exactly H1's
                ' attachments.
                .Attachments.Clear()
                If H1.Attachments.Count > 0 Then
                    For t = 0 To H1.Attachments.Count - 1
                        Dim NewPlate As Attachment
                        NewPlate = New Attachment(CountryLookup.GeneralInfo.UnitSystem)
                        H1.Attachments(t).CopyTo(NewPlate)
                        .Attachments.Add(NewPlate)
                    Next
                End If
                .HasExternalRC = H1.HasExternalRC
                H1.ConcreteSection.Copy(.ConcreteSection)
                .HasFins = H1.HasFins
                .CoatingModel = H1.CoatingModel.Clone()
            End With
        End Function
        ''' <summary>
        ''' Copies an array of anchors: Nothing in gives Nothing out. Otherwise H2 is resized to
        ''' H1's bounds, and each slot gets a new anchor filled from H1. An exception, for example
        ''' from a Nothing entry in H1, stops the loop silently and leaves the later slots of H2 as
        ''' Nothing.
        ''' </summary>
        Shared Function Copy(ByRef H1() As HelicalAnchor, ByRef H2() As HelicalAnchor)
            Try
                If H1 Is Nothing Then
                    H2 = Nothing
                Else
                    Dim c1 As Integer = H1.GetUpperBound(0)
                    ReDim H2(c1)
                    For t = 0 To c1
                        H2(t) = New HelicalAnchor
                        H1(t).Copy(H1(t), H2(t))
                    Next
                End If

            Catch ex As Exception

            End Try
        End Function
        ''' <summary>
        ''' Returns a strength ratio for corrosion: the remaining plate thickness over the original
        ''' for that stage. Thickness 0.5 with loss 0.1 gives 0.8. A loss not above Epsilon keeps
        ''' the ratio at 1, and a loss reaching the full thickness is floored at Epsilon.
        ''' </summary>
        Function AdjustPlateSTR_ForCorrosionLoss(ByRef stage As Integer, ByRef CorrTH As MOD_HelicalPileResults.HelicalPileResults, ByRef HP As HelixPlate) As Double
            Dim STRratio As Double = 1
            If CorrTH.TlossSteel(stage) > Epsilon Then STRratio = (HP.HelixThickness - CorrTH.TlossSteel(stage)) / HP.HelixThickness
            STRratio = Math.Max(STRratio, Epsilon)
            Return STRratio
        End Function
        ''' <summary>
        ''' For unit systems other than 1, the user value is first rescaled by the Dx ratio between
        ''' MaterialTable(0) and the chosen table, and the result is divided by their L ratio. The
        ''' estimate is 1360 / 90 × Kt^−0.62. With ID 1 and KT_user 8 that is 15.11 × 0.2755 ≈ 4.16.
        ''' </summary>
        Function Estimate_Kt(ByRef KT_user As Double, ByRef ID As Integer) As Double
            Dim InvKt As Double = KT_user
            Dim Scaling_Length_Plates As Double = 1
            'assumes that kt is the same for every plate and scales the other plates to the first one
            If ID <> 1 Then
                InvKt *= UnitConversions.MaterialTable(0).Dx / UnitConversions.MaterialTable(ID - 1).Dx
                Scaling_Length_Plates = UnitConversions.MaterialTable(0).L / UnitConversions.MaterialTable(ID - 1).L
            End If
            Return 1360 / 90 * InvKt ^ (-0.62) * (1 / Scaling_Length_Plates)
        End Function
        ''' <summary>
        ''' Converts the anchor in place. Each value is multiplied by the converter factor used for
        ''' its kind: Dx or L for lengths, EnergyFactor for moduli, Moment for torques, PoissonRatio
        ''' for capacities and DensityFactor for strengths. When DoRound is set, each value is then
        ''' rounded to the converter's digits for that kind. Plates, attachments and the coating
        ''' offset follow. A second call converts the values again, so each conversion must run only
        ''' once.
        ''' </summary>
        Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            With Me
                .PipeDiameter *= U.Dx
                .PipeThickness *= U.Dx
                .CrossSectionArea *= U.CrossSectionArea
                .MomentOfInertia *= U.SecondMoment
                .SectionModulusX *= U.EnergyFactor
                .ElasticModulusXY *= U.EnergyFactor
                .PlasticModulusX *= U.EnergyFactor
                .RadiusOfGyration *= U.Dx
                .TorsionalConstant *= U.SecondMoment
                .YieldTorque *= U.Moment
                .Tplastic *= U.Moment
                .InitialOffset *= U.L
                .YieldStrength *= U.DensityFactor
                .UltimateStrength *= U.DensityFactor
                .ConcreteStrength *= U.DensityFactor
                .TipCapacity *= U.PoissonRatio
                .ShaftCapacity *= U.PoissonRatio
                .QyMechanical *= U.PoissonRatio
                .ElasticModulus *= U.E
                .ConcreteModulus *= U.E
                ' TipStiffness is divided by the length factor instead of multiplied by it.
                .TipStiffness *= (1 / U.L)
                .TorqueRating *= U.Moment
                .PerimeterUser *= U.Dx
                .ExternalPipe.OuterDiameter *= U.Dx
                .ExternalPipe.WallThickness *= U.Dx
                .ExternalPipe.Area *= U.CrossSectionArea
                .ExternalPipe.MomentOfInertia *= U.SecondMoment
                .ExternalPipe.SectionModulusXX *= U.EnergyFactor
                .ExternalPipe.PlasticModulusXX *= U.EnergyFactor
                .ExternalPipe.RadiusOfGyration *= U.Dx
                .ExternalPipe.TorsionalConstant *= U.SecondMoment
                If DoRound Then
                    .PipeDiameter = Math.Round(.PipeDiameter, U.j)
                    .PipeThickness = Math.Round(.PipeThickness, U.j)
                    .CrossSectionArea = Math.Round(.CrossSectionArea, U.m)
                    .MomentOfInertia = Math.Round(.MomentOfInertia, U.r + 2)
                    .SectionModulusX = Math.Round(.SectionModulusX, U.Code11)
                    .ElasticModulusXY = Math.Round(.ElasticModulusXY, U.Code11)
                    .PlasticModulusX = Math.Round(.PlasticModulusX, U.Code11)
                    .RadiusOfGyration = Math.Round(.RadiusOfGyration, U.j)
                    .TorsionalConstant = Math.Round(.TorsionalConstant, U.r + 2)
                    .YieldTorque = Math.Round(.YieldTorque, U.q)
                    .Tplastic = Math.Round(.Tplastic, U.q)
                    .InitialOffset = Math.Round(.InitialOffset, U.h)
                    .YieldStrength = Math.Round(.YieldStrength, U.n)
                    .ConcreteStrength = Math.Round(.ConcreteStrength, U.n)
                    .UltimateStrength = Math.Round(.UltimateStrength, U.n)
                    .TipCapacity = Math.Round(.TipCapacity, U.rF)
                    .ShaftCapacity = Math.Round(.ShaftCapacity, U.rF)
                    .QyMechanical = Math.Round(.QyMechanical, U.rF)
                    .ElasticModulus = Math.Round(.ElasticModulus, U.n)
                    .ConcreteModulus = Math.Round(.ConcreteModulus, U.n)
                    .TorqueRating = Math.Round(.TorqueRating, U.rF)
                    .PerimeterUser = Math.Round(.PerimeterUser, U.j)
                    .ExternalPipe.OuterDiameter = Math.Round(.ExternalPipe.OuterDiameter, U.j)
                    .ExternalPipe.WallThickness = Math.Round(.ExternalPipe.WallThickness, U.j)
                    .ExternalPipe.Area = Math.Round(.ExternalPipe.Area, U.m)
                    .ExternalPipe.MomentOfInertia = Math.Round(.ExternalPipe.MomentOfInertia, U.r)
                    .ExternalPipe.SectionModulusXX = Math.Round(.ExternalPipe.SectionModulusXX, U.Code11)
                    .ExternalPipe.PlasticModulusXX = Math.Round(.ExternalPipe.PlasticModulusXX, U.Code11)
                    .ExternalPipe.RadiusOfGyration = Math.Round(.ExternalPipe.RadiusOfGyration, U.j)
                    .ExternalPipe.TorsionalConstant = Math.Round(.ExternalPipe.TorsionalConstant, U.r)
                End If
            End With
            ' With no plates the upper bound is -1, and this loop runs zero times. Attachments
            ' also receive the project's unit system as a third argument.
            Dim cy As Integer = Me.Helices.GetUpperBound(0)
            For t = 0 To cy 'zero based
                Me.Helices(t).ModifyUnits(U, DoRound)
            Next
            If Me.Attachments.Count > 0 Then
                For t = 0 To Me.Attachments.Count - 1
                    Me.Attachments(t).ModifyUnits(U, DoRound, CountryLookup.Project3D.GeneralInfo.UnitSystem)
                Next
            End If
            ' Of the coating model, only Offset is converted, using the length factor L.
            If CoatingModel IsNot Nothing Then
                With CoatingModel
                    .Offset *= U.L
                    If DoRound Then
                        .Offset = Math.Round(.Offset, U.h)
                    End If
                End With
            End If
        End Sub
    End Class
End Module
