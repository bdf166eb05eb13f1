Partial Module CodeTables
    ' Unit conversion factors of the helical pile tables below (1 in = 1/12 ft, 1 cm = 1/30.48 ft, 1 ksi = 6.894757 MPa).
    Public Const in2ft As Double = 1 / 12
    Public Const ft2in As Double = 12
    Public Const mm2ft As Double = 1 / 304.8
    Public Const cm2ft2 As Double = 1 / 30.48 ^ 2
    Public Const cm2ft3 As Double = 1 / 30.48 ^ 3
    Public Const cm2ft4 As Double = 1 / 30.48 ^ 4
    Public Const ksi2Mpa As Double = 6.894757

    ''' <summary>
    ''' Determines the color for the support stress forces
    ''' </summary>
    Public Function SupportStressColor(ByRef SI As SoilReinforcement.Support, ByRef i As Int32, ByRef [Type] As Int32, ByRef Force As Int32) As Color
        Try
            Dim F As Double
            Select Case [Type]
                Case 0
                    Select Case Force
                        Case 0
                            F = SI.StressCheck(i)
                        Case 1
                            F = SI.StressCheckMax
                        Case 2
                            F = SI.ForceFactorA
                    End Select
                Case 1
                    Select Case Force
                        Case 0
                            F = SI.UtilizationStr(i)
                        Case 1
                            F = SI.LoadFactor
                        Case 2
                            F = SI.ForceFactorB
                    End Select
                Case 2
                    Select Case Force
                        Case 0
                            F = SI.SubgradeReactions(i)
                        Case 1
                            F = SI.StressLimitB
                        Case 2
                            F = SI.ForceFactorC
                    End Select
            End Select
            Return UnitConversions.interpolatedColor(F)
        Catch ex As Exception
        End Try
    End Function
    Public Sub CreateDefaultHelicalPile(ByRef PI As Helical_Pile, ByRef A As SummaryTableBuilder.DesignSection)
        PI = New Helical_Pile
        PI.X = (A.ProjectInfo.Right + A.ProjectInfo.Left) / 2
        PI.Z = A.Stages(0).Boundaries(0).Y
        PI.Type = 0
        PI.Index = 0
        PI.Angle = 0.17 * (2 * Math.PI)
        PI.kUnbraced = 9
        If A.ProjectInfo.UnitSystem = 1 Then
            PI.Lfree = 0.8 * 120 * in2ft
            PI.Lfix = BinaryResources.GetDouble(85)
        Else
            PI.Lfix = 0.6 * 120 * in2ft
            PI.Lfree = 18 * in2ft
        End If
        PI.Li.Add(New HelixPile.Lsection(PI.Lfree + PI.Lfix, 0))

        PI.Redim_Support_Nstages(A.Stages.Count - 1)
        For i = 0 To PI.IsActive.GetUpperBound(0)
            PI.IsActive(i) = True
        Next
    End Sub
    Public Sub ImportPeltaNia_HelicalAnchors(ByRef A() As HelicalAnchor, ByVal ImportUnitSystem As Int32)
        Dim i As Int32
        Dim InitialValue As Int32 = -1
        If A Is Nothing Then
            InitialValue = -1
        Else
            InitialValue = A.GetUpperBound(0)
        End If
        i = InitialValue + 1
        ReDim Preserve A(i)
        A(i) = New HelicalAnchor
        A(i).Name = "RJ-PSTA-300 (with 36"" pile)"
        A(i).Manufacturer = "PELTANIA"
        A(i).WEB = "peltania.example"
        A(i).Telephone = "1-800-555-0100"
        A(i).PipeDiameter = 12 * in2ft
        A(i).PipeThickness = 0.75 * in2ft
        A(i).CrossSectionArea = 4.372 * in2ft ^ 2
        A(i).YieldStrength = 80 * ksi2Mpa
        A(i).UltimateStrength = 100 * ksi2Mpa * 1.33
        A(i).MomentOfInertia = 78.9 * in2ft ^ 4
        A(i).SectionModulusX = 13.1 * in2ft ^ 3
        A(i).PlasticModulusX = 19.3 * in2ft ^ 3
        A(i).RadiusOfGyration = BinaryResources.GetDouble(4073)
        A(i).TorsionalConstant = 157.8 * in2ft ^ 4
        A(i).YieldTorque = 262000 * ft2in ^ 3
        A(i).Tplastic = 27900 * ft2in ^ 3
        A(i).ShaftCapacity = BinaryResources.GetDouble(4077)
        ReDim A(i).Helices(0)
        A(i).Helices(0) = New HelixPlate
        A(i).UseDifferentPlates = False
        A(i).Helices(0).HelixDiameter = BinaryResources.GetDouble(95)
        A(i).Helices(0).HelixThickness = 130 * in2ft
        A(i).Helices(0).AhelixEffective = BinaryResources.GetDouble(4073)
        A(i).Helices(0).ShaftResistance = 2.8 * SF
        A(i).Helices(0).QsAll = BinaryResources.GetDouble(4077)
        A(i).Helices(0).Spacing = 18 * in2ft * A(i).Helices(0).HelixDiameter / BinaryResources.GetDouble(95)
        A(i).TipStiffness = BinaryResources.GetDouble(85)
        A(i).TorqueRating = BinaryResources.GetDouble(15)

        i = i + 1
        ReDim Preserve A(i)
        A(i) = New HelicalAnchor
        A(i).Name = "RJ-SS 10 (with 10-inch pile)"
        A(i).Manufacturer = "PELTANIA"
        A(i).WEB = "peltania.example"
        A(i).Telephone = "1-800-555-0100"
        A(i).PipeDiameter = 2.375 * in2ft
        A(i).PipeThickness = 0.203 * in2ft
        A(i).CrossSectionArea = 1.309 * in2ft ^ 2
        A(i).YieldStrength = 80 * ksi2Mpa
        A(i).UltimateStrength = 100 * ksi2Mpa * 1.33
        A(i).MomentOfInertia = 0.975 * in2ft ^ 4
        A(i).SectionModulusX = 0.822 * in2ft ^ 3
        A(i).PlasticModulusX = 1.08 * in2ft ^ 3
        A(i).RadiusOfGyration = 0.862 * in2ft
        A(i).TorsionalConstant = 1.95 * in2ft ^ 4
        A(i).YieldTorque = 15800 * ft2in ^ 3
        A(i).Tplastic = 867 * ft2in ^ 3
        A(i).ShaftCapacity = BinaryResources.GetDouble(4077)
        ReDim A(i).Helices(0)
        A(i).Helices(0) = New HelixPlate
        A(i).UseDifferentPlates = False
        A(i).Helices(0).HelixDiameter = BinaryResources.GetDouble(95)
        A(i).Helices(0).HelixThickness = BinaryResources.GetDouble(17)
        A(i).Helices(0).AhelixEffective = 95.8 * in2ft ^ 2
        A(i).Helices(0).ShaftResistance = 13.6 * SF
        A(i).Helices(0).QsAll = 13.6 * SF
        A(i).Helices(0).Spacing = 18 * in2ft * A(i).Helices(0).HelixDiameter / BinaryResources.GetDouble(95)
        A(i).TipStiffness = 26.7 * rad2deg2nd / ft2in
        A(i).TorqueRating = BinaryResources.GetDouble(15)
        i = i + 1
        ReDim Preserve A(i)
        A(i) = New HelicalAnchor
        A(i).Name = "RJ-SS 150 (with 3.5-inch pile)"
        A(i).Manufacturer = "PELTANIA"
        A(i).WEB = "peltania.example"
        A(i).Telephone = "1-800-555-0100"
        A(i).PipeDiameter = 12.4 * mm2ft
        A(i).PipeThickness = 0.67 * mm2ft
        A(i).CrossSectionArea = 24.1 * cm2ft2
        A(i).YieldStrength = 80 * ksi2Mpa
        A(i).UltimateStrength = 100 * ksi2Mpa * 1.33
        A(i).MomentOfInertia = 18.3 * cm2ft4
        A(i).SectionModulusX = 24.5 * cm2ft3
        A(i).PlasticModulusX = 46.3 * cm2ft3
        A(i).RadiusOfGyration = 2.2 * mm2ft
        A(i).TorsionalConstant = 40.8 * cm2ft4
        A(i).YieldTorque = 901150 * cm2ft3
        A(i).Tplastic = 99700 * cm2ft3
        A(i).ShaftCapacity = BinaryResources.GetDouble(4077)
        ReDim A(i).Helices(0)
        A(i).Helices(0) = New HelixPlate
        A(i).UseDifferentPlates = False
        A(i).Helices(0).HelixDiameter = BinaryResources.GetDouble(95)
        A(i).Helices(0).HelixThickness = BinaryResources.GetDouble(17)
        A(i).Helices(0).AhelixEffective = 50.6 * in2ft ^ 2
        A(i).Helices(0).ShaftResistance = 19 * SF
        A(i).Helices(0).QsAll = 147 * SF
        A(i).Helices(0).Spacing = 18 * in2ft * A(i).Helices(0).HelixDiameter / BinaryResources.GetDouble(95)
        A(i).TipStiffness = BinaryResources.GetDouble(93)
        A(i).TorqueRating = BinaryResources.GetDouble(95)
        i = i + 1
        ReDim Preserve A(i)
        A(i) = New HelicalAnchor
        A(i).Name = TextDecoder.Decode("", 61151)
        A(i).Manufacturer = "PELTANIA"
        A(i).WEB = "peltania.example"
        A(i).Telephone = "1-800-555-0100"
        A(i).PipeDiameter = BinaryResources.GetDouble(503)
        A(i).PipeThickness = BinaryResources.GetDouble(4094)
        A(i).CrossSectionArea = BinaryResources.GetDouble(4095)
        A(i).YieldStrength = 80 * ksi2Mpa
        A(i).UltimateStrength = 100 * ksi2Mpa * 1.33
        A(i).MomentOfInertia = BinaryResources.GetDouble(4096)
        A(i).SectionModulusX = BinaryResources.GetDouble(4097)
        A(i).PlasticModulusX = BinaryResources.GetDouble(4098)
        A(i).RadiusOfGyration = BinaryResources.GetDouble(4099)
        A(i).TorsionalConstant = BinaryResources.GetDouble(4100)
        A(i).YieldTorque = BinaryResources.GetDouble(113)
        A(i).Tplastic = BinaryResources.GetDouble(4101)
        ReDim A(i).Helices(0)
        A(i).Helices(0) = New HelixPlate
        A(i).UseDifferentPlates = False
        A(i).ShaftCapacity = BinaryResources.GetDouble(4077)
        A(i).Helices(0).HelixDiameter = BinaryResources.GetDouble(95)
        A(i).Helices(0).HelixThickness = BinaryResources.GetDouble(17)
        A(i).Helices(0).AhelixEffective = BinaryResources.GetDouble(4102)
        A(i).Helices(0).ShaftResistance = BinaryResources.GetDouble(4103)
        A(i).Helices(0).QsAll = BinaryResources.GetDouble(4104)
        A(i).Helices(0).Spacing = 18 * in2ft * A(i).Helices(0).HelixDiameter / BinaryResources.GetDouble(95)
        A(i).TipStiffness = BinaryResources.GetDouble(93)
        A(i).TorqueRating = BinaryResources.GetDouble(326)
        Dim j As Int32
        For j = InitialValue + 1 To i
            A(j).TipCapacity = A(j).CrossSectionArea * A(j).UltimateStrength
            A(j).ShaftCapacity = A(j).CrossSectionArea * A(j).YieldStrength
            A(j).Nhelix = 1
            A(j).Helices(0).Pitch = 18 * in2ft
            A(j).InitialOffset = BinaryResources.GetDouble(17)
            A(j).ElasticModulus = 70 * ksi2Mpa
        Next
        If ImportUnitSystem = 1 Then Return
        Dim UC As UnitConversions.UnitConversion = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(0), UnitConversions.MaterialTable(ImportUnitSystem - 1))
        For j = InitialValue + 1 To i
            A(j).ModifyUnits(UC, False)
        Next
    End Sub
    Public Sub SetOnlyPeltania(ByRef a() As HelicalAnchor)
        Dim UnitSystem As Int32 = CountryLookup.GeneralInfo.UnitSystem
        a = Nothing
        ImportPeltaNia_HelicalAnchors(a, UnitSystem)
    End Sub
    Public Sub SetOnlyMagnum(ByRef a() As HelicalAnchor)
        Dim UnitSystem As Int32 = CountryLookup.GeneralInfo.UnitSystem
        a = Nothing
        Import_Magnum(a, UnitSystem)
    End Sub
    Public Sub CheckAllHelicalPileIndexes(ByRef A() As SummaryTableBuilder.DesignSection)
        Dim iHmax As Int32 = CountryLookup.HelicalAnchors.GetUpperBound(0)
        Dim i As Int32
        For i = 0 To A.GetUpperBound(0)
            For j As Int32 = 0 To A(i).Anchors3.Count - 1
                A(i).Anchors3(j).MyPile.Index = Math.Min(iHmax, A(i).Anchors3(j).MyPile.Index)
                A(i).Anchors3(j).MyPile.Index = Math.Max(A(i).Anchors3(j).MyPile.Index, 0)
            Next
        Next

    End Sub
    Public Function GetPileTypeDescription(ByRef PileType As Int32) As String
        Select Case PileType
            Case -1
                Return TextDecoder.Decode("", 58599)
            Case 3
                Return TextDecoder.Decode("", 62557)
            Case 5
                Return TextDecoder.Decode("", 62258)
            Case 1
                Return TextDecoder.Decode("", 57787)
            Case 2
                Return TextDecoder.Decode("", 57470)
            Case 4
                Return TextDecoder.Decode("", 61279)
            Case 6
                Return TextDecoder.Decode("", 58715)
            Case Else
                Return TextDecoder.Decode("", 63657)
        End Select
    End Function
    Public Function EncodeInstallationMethod(ByVal Method As String) As Int32
        Select Case Method.ToLower()
            Case TextDecoder.Decode("", 58389)
                Return 1
            Case TextDecoder.Decode("", 57983)
                Return 3
            Case TextDecoder.Decode("", 61706)
                Return BinaryResources.GetInt(2)
            Case TextDecoder.Decode("", 62897)
                Return BinaryResources.GetInt(16)
            Case TextDecoder.Decode("", 59118)
                Return BinaryResources.GetInt(15)
            Case TextDecoder.Decode("", 58238)
                Return BinaryResources.GetInt(17)
            Case TextDecoder.Decode("", 62842)
                Return -1
            Case Else
                Return 0
        End Select
    End Function

    Public Class HelixPlate
        Public Spacing As Double
        Public HelixDiameter As Double
        Public HelixThickness As Double
        Public ShaftResistance As Double
        Public QsAll As Double
        Public AhelixEffective As Double
        Public Pitch As Double
        Public IsConcrete As Boolean
        Public Shape As Int32
        Public Const ShapeRectangular As Int32 = 0
        Public Const ShapeCircular As Int32 = 1
        Public Const ShapeSquare As Int32 = 2
        Public Const ShapeComposite As Int32 = 3
        Public Height As Double
        Public Width As Double
        Public Bext As Double
        Public Sub New()
            HelixDiameter = BinaryResources.GetDouble(93)
            Spacing = 18 * in2ft * HelixDiameter
            HelixThickness = BinaryResources.GetDouble(17)
            ShaftResistance = 100 * ksi2Mpa * 1.33
            QsAll = 2000
            AhelixEffective = 9
            Pitch = 18 * in2ft
            Shape = ShapeRectangular
        End Sub
        Public Function IsRectangular() As Boolean
            If Shape = ShapeRectangular Then
                Return False
            Else
                Return True
            End If
        End Function
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            Spacing *= U.L
            HelixDiameter *= U.Dx
            HelixThickness *= U.Dx
            Pitch *= U.Dx
            AhelixEffective *= U.L ^ 2
            ShaftResistance *= U.PoissonRatio
            QsAll *= U.PoissonRatio
            Height *= U.D
            Width *= U.D
            Bext *= U.D
            If DoRound Then
                Spacing = Math.Round(Spacing, U.h)
                HelixDiameter = Math.Round(HelixDiameter, U.j)
                HelixThickness = Math.Round(HelixThickness, U.j)
                AhelixEffective = Math.Round(AhelixEffective, U.h * 3)
                Pitch = Math.Round(Pitch, U.j)
                ShaftResistance = Math.Round(ShaftResistance, U.rF)
                QsAll = Math.Round(QsAll, U.rF)
                Height = Math.Round(Height, U.i)
                Width = Math.Round(Width, U.i)
                Bext = Math.Round(Bext, U.i)
            End If
        End Sub
        Public Overloads Function ToString(ByRef s2 As String, ByRef Version As Double) As String
            Dim S As String
            S += HelixDiameter & s2
            S += Me.Spacing & s2
            S += HelixThickness & s2
            S += Me.ShaftResistance & s2
            S += Me.QsAll & s2
            S += Me.AhelixEffective & s2
            If Version >= 214 Then
                S += IsRectangular() & s2
                S += IsConcrete & s2
            End If
            S += Pitch & vbNewLine
            Return S
        End Function

        Public Overloads Function FromString(ByRef s As String, ByRef c As Int32, ByRef STR As String, ByRef Version As Double) As Object
            HelixDiameter = UnitConversions.GetTextToCharNew(s, c, STR)
            Spacing = UnitConversions.GetTextToCharNew(s, c, STR)
            HelixThickness = UnitConversions.GetTextToCharNew(s, c, STR)
            Me.ShaftResistance = UnitConversions.GetTextToCharNew(s, c, STR)
            Me.QsAll = UnitConversions.GetTextToCharNew(s, c, STR)
            Me.AhelixEffective = UnitConversions.GetTextToCharNew(s, c, STR)
            Shape = ShapeRectangular
            If Version >= 214 Then
                Me.IsConcrete = UnitConversions.GetTextToCharNew(s, c, STR)
            Else
                IsConcrete = False
            End If
            Pitch = UnitConversions.GetTextToCharNew(s, c, vbNewLine)
        End Function
        Public Overloads Sub WriteToXML(ByRef x As System.Xml.XmlWriter, ByRef ID As String)
            x.WriteStartElement("HelicalAnchor")
            x.WriteAttributeString("ID", ID)
            x.WriteElementString("S", Spacing)
            x.WriteElementString("Dh", HelixDiameter)
            x.WriteElementString("Th", HelixThickness)
            x.WriteElementString("Qs", ShaftResistance)
            x.WriteElementString("QsAll", QsAll)
            x.WriteElementString("AhelixEffective", AhelixEffective)
            x.WriteElementString("Pitch", Pitch)
            x.WriteElementString("IsConcrete", IsConcrete)
            x.WriteElementString("Shape", Shape)
            x.WriteElementString("H", Height)
            x.WriteElementString("B", Width)
            x.WriteElementString("Bext", Bext)
            x.WriteEndElement()
        End Sub

    End Class
End Module
