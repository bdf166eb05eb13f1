Option Explicit On
Imports System.Xml

Partial Module CodeTables


    Partial Public Class HelicalAnchor
#Region "WINDOW"



#End Region 'Window


        Private Sub ReadHelicalPileConfigurationsXML(ByRef node As System.Xml.XmlNode, ByRef Index As Integer)
            Me.Attachments.Clear()
            For Each xNode As System.Xml.XmlNode In node.ChildNodes
                Dim NodeName As String = xNode.LocalName
                Select Case NodeName
                    Case My.Resources.Lsection.ToString
                        Dim Value = New Attachment(Index)
                        Call Value.ReadFromXML(xNode, Index)
                        Call Me.Attachments.Add(Value)
                End Select
            Next


        End Sub


        Public Sub SaveXMLFile(ByVal aFileName As String)
            'Create or open a file for writing


            Try  ' If File exist Delete before write on it
                My.Computer.FileSystem.DeleteFile(aFileName)
            Catch exeptionReference As System.Exception
                ' no file to remove
            End Try


            Dim w As XmlTextWriter = New XmlTextWriter(aFileName, System.Text.Encoding.UTF8)
            'Begin writing output using w,
            w.WriteStartDocument(True)
            Call WriteToXML(w, Me.Name)
            w.WriteEndDocument()
            w.Close()
        End Sub
        Public Sub RecalculateBasicProperties()
            Dim x0 As Double
            Dim ShaftArea As Double = BinaryResources.GetDouble(3)


            Select Case SectionType


                Case 0
                    x0 = Math.PI / 4 * (PipeDiameter ^ 2 - (PipeDiameter - 2 * PipeThickness) ^ 2)          'Xarea
                    CrossSectionArea = Math.Round(x0, CountryLookup.Project3D.GeneralInfo.Precision)
                    x0 = Math.PI * (PipeDiameter ^ 4.0R - (PipeDiameter - 2 * PipeThickness) ^ 4.0R) / 64.0R  'Ixx [in^4]
                    MomentOfInertia = Math.Round(x0, CountryLookup.Project3D.GeneralInfo.SectionDigits)            'Ixx
                    x0 = System.Math.Sqrt(MomentOfInertia / CrossSectionArea)     'radio de giro
                    x0 = Math.Round(x0, CountryLookup.Project3D.GeneralInfo.RadiusDigits)
                    Me.RadiusOfGyration = x0
                    x0 = Math.PI * (PipeDiameter ^ 4.0R - (PipeDiameter - 2 * PipeThickness) ^ 4.0R) / (32.0R * PipeDiameter) 'SxxDUCTILE
                    SectionModulusX = Math.Round(x0, CountryLookup.Project3D.GeneralInfo.SectionDigits)
                    x0 = (PipeDiameter ^ 3.0R - (PipeDiameter - 2 * PipeThickness) ^ 3.0R) / 6.0R
                    PlasticModulusX = Math.Round(x0, CountryLookup.Project3D.GeneralInfo.RadiusDigits)
                    PerimeterUser = PipeDiameter * Math.PI


                Case 1
                    x0 = PipeDiameter ^ 2
                    CrossSectionArea = Math.Round(x0, CountryLookup.Project3D.GeneralInfo.Precision)
                    ShaftArea = CrossSectionArea
                    x0 = PipeDiameter ^ 4.0R / 12.0R
                    MomentOfInertia = Math.Round(x0, CountryLookup.Project3D.GeneralInfo.SectionDigits)
                    x0 = System.Math.Sqrt(MomentOfInertia / CrossSectionArea)     'radio de giro
                    x0 = Math.Round(x0, CountryLookup.Project3D.GeneralInfo.RadiusDigits)
                    Me.RadiusOfGyration = x0
                    x0 = PipeDiameter ^ 3.0R / 6.0R
                    SectionModulusX = Math.Round(x0, CountryLookup.Project3D.GeneralInfo.SectionDigits)
                    x0 = PipeDiameter ^ 3.0R / 4.0R
                    PlasticModulusX = Math.Round(x0, CountryLookup.Project3D.GeneralInfo.SectionDigits)
                    PerimeterUser = PipeDiameter * 4.0R


                Case 2
                    x0 = PipeDiameter ^ 2 - (PipeDiameter - 2 * PipeThickness) ^ 2
                    x0 = Math.Max(x0, 0.0R)
                    CrossSectionArea = Math.Round(x0, CountryLookup.Project3D.GeneralInfo.Precision)
                    ShaftArea = PipeDiameter ^ 2
                    x0 = PipeDiameter ^ 4.0R / 12.0R - (PipeDiameter - 2 * PipeThickness) ^ 4.0R / 12.0R
                    x0 = Math.Max(x0, 0.0R)
                    MomentOfInertia = Math.Round(x0, CountryLookup.Project3D.GeneralInfo.SectionDigits)
                    x0 = System.Math.Sqrt(MomentOfInertia / CrossSectionArea)     'radio de giro
                    x0 = Math.Round(x0, CountryLookup.Project3D.GeneralInfo.RadiusDigits)
                    Me.RadiusOfGyration = x0
                    x0 = PipeDiameter ^ 3.0R / 6.0R - (PipeDiameter - 2 * PipeThickness) ^ 3.0R / 6.0R
                    x0 = Math.Max(x0, 0.0R)
                    SectionModulusX = Math.Round(x0, CountryLookup.Project3D.GeneralInfo.SectionDigits)
                    x0 = PipeDiameter ^ 3.0R / 4.0R - (PipeDiameter - 2 * PipeThickness) * (0.5R * PipeDiameter - PipeThickness) ^ 2
                    x0 = Math.Max(x0, 0.0R)
                    PlasticModulusX = Math.Round(x0, CountryLookup.Project3D.GeneralInfo.SectionDigits)
                    PerimeterUser = PipeDiameter * 4.0R


            End Select
            ShaftCapacity = Math.Round(YieldStrength * CrossSectionArea * CountryLookup.GeneralInfo().ResistanceFactor, CountryLookup.Project3D.GeneralInfo.RoundingDigits)
            TipCapacity = ShaftCapacity
            Call RecalcTorsionParameters(True, True, True)
            For i As Integer = 0 To Helices.GetUpperBound(0)
                Me.Helices(i).AhelixEffective = Helices(i).RecalculateArea(Me.PipeDiameter, CountryLookup.Project3D.GeneralInfo, ShaftArea)
            Next i
        End Sub
        Public Function ReturnFullShaftArea() As Double


            Select Case SectionType


                Case 0
                    Return Math.Round(Math.PI / 4 * Math.Pow(PipeDiameter, 2.0R), CountryLookup.Project3D.GeneralInfo.Precision)


                Case 1
                    Return Math.Round(Math.Pow(PipeDiameter, 2.0R), CountryLookup.Project3D.GeneralInfo.Precision)


                Case 2
                    Return Math.Round(Math.Max(Math.Pow(PipeDiameter, 2.0R), 0.0R), CountryLookup.Project3D.GeneralInfo.Precision)


            End Select
            Return BinaryResources.GetDouble(3)
        End Function
        Public Sub RecalcTorsionParameters(ByRef AllowNONLY_E As Boolean, ByRef AllowE_ELASTIC As Boolean, ByRef AllowPLASTIC As Boolean)
            Select Case SectionType


                Case 0
                    If AllowPLASTIC Then TorsionalConstant = Math.PI * (PipeDiameter ^ 4.0R - (PipeDiameter - 2 * PipeThickness) ^ 4.0R) / 32.0R
                    If AllowE_ELASTIC Then YieldTorque = YieldStrength * CountryLookup.GeneralInfo().ResistanceFactor * TorsionalConstant / (0.5R * PipeDiameter) * CountryLookup.GeneralInfo().ShearFactor
                    If AllowNONLY_E Then Tplastic = UltimateStrength * CountryLookup.GeneralInfo().ResistanceFactor * TorsionalConstant / (0.5R * PipeDiameter) * CountryLookup.GeneralInfo().ShearFactor
                    If AllowPLASTIC Then ElasticModulusXY = TorsionalConstant / (0.5R * PipeDiameter)


                Case 1
                    If AllowPLASTIC Then TorsionalConstant = 2.25R * (0.5R * PipeDiameter) ^ 4.0R
                    If AllowE_ELASTIC Then YieldTorque = YieldStrength * CountryLookup.GeneralInfo().ResistanceFactor * TorsionalConstant / (0.5R * PipeDiameter / BinaryResources.GetDouble(743)) * CountryLookup.GeneralInfo().ShearFactor
                    If AllowNONLY_E Then Tplastic = UltimateStrength * CountryLookup.GeneralInfo().ResistanceFactor * TorsionalConstant / (0.5R * PipeDiameter / BinaryResources.GetDouble(743)) * CountryLookup.GeneralInfo().ShearFactor
                    If AllowPLASTIC Then ElasticModulusXY = BinaryResources.GetDouble(4151) * PipeDiameter ^ 3.0R


                Case 2
                    If AllowPLASTIC Then TorsionalConstant = 2.25R * ((0.5R * PipeDiameter) ^ 4.0R - (0.5R * (PipeDiameter - 2 * PipeThickness)) ^ 4.0R)
                    If AllowE_ELASTIC Then YieldTorque = YieldStrength * CountryLookup.GeneralInfo().ResistanceFactor * TorsionalConstant / (0.5R * PipeDiameter / BinaryResources.GetDouble(743)) * CountryLookup.GeneralInfo().ShearFactor
                    If AllowNONLY_E Then Tplastic = UltimateStrength * CountryLookup.GeneralInfo().ResistanceFactor * TorsionalConstant / (0.5R * PipeDiameter / BinaryResources.GetDouble(743)) * CountryLookup.GeneralInfo().ShearFactor
                    If AllowPLASTIC Then ElasticModulusXY = BinaryResources.GetDouble(4151) * PipeDiameter ^ 3.0R - BinaryResources.GetDouble(4151) * (PipeDiameter - 2 * PipeThickness) ^ 3.0R


            End Select


            If AllowPLASTIC Then
                ElasticModulusXY = Math.Round(ElasticModulusXY, CountryLookup.Project3D.GeneralInfo.TorsionModulusDigits)
                YieldTorque = ElasticModulusXY * YieldStrength * CountryLookup.GeneralInfo().ResistanceFactor * CountryLookup.GeneralInfo().ShearFactor
                Tplastic = YieldTorque
            End If
            YieldTorque = Math.Round(YieldTorque, CountryLookup.Project3D.GeneralInfo.TorqueDigits)
            Tplastic = System.Math.Max(YieldTorque, Math.Round(Tplastic, CountryLookup.Project3D.GeneralInfo.TorqueDigits))


        End Sub
        Public Sub RecalculateExternalPipeBasicProperties()
            Dim x0 As Double


            x0 = Math.PI / 4 * (ExternalPipe.OuterDiameter ^ 2 - (ExternalPipe.OuterDiameter - 2 * ExternalPipe.WallThickness) ^ 2)          'Xarea
            ExternalPipe.Area = Math.Round(x0, CountryLookup.Project3D.GeneralInfo.Precision)
            x0 = Math.PI * (ExternalPipe.OuterDiameter ^ 4.0R - (ExternalPipe.OuterDiameter - 2 * ExternalPipe.WallThickness) ^ 4.0R) / 64.0R  'Ixx [in^4]
            ExternalPipe.MomentOfInertia = Math.Round(x0, CountryLookup.Project3D.GeneralInfo.SectionDigits)            'Ixx
            x0 = System.Math.Sqrt(ExternalPipe.MomentOfInertia / ExternalPipe.Area)     'radio de giro
            x0 = Math.Round(x0, CountryLookup.Project3D.GeneralInfo.RadiusDigits)
            ExternalPipe.RadiusOfGyration = x0
            x0 = StrutFunctions.PipeSxx(ExternalPipe.OuterDiameter, ExternalPipe.WallThickness, CountryLookup.Project3D.GeneralInfo.SectionDigits)
            ExternalPipe.SectionModulusXX = Math.Round(x0, CountryLookup.Project3D.GeneralInfo.SectionDigits)
            x0 = (ExternalPipe.OuterDiameter ^ 3.0R - (ExternalPipe.OuterDiameter - 2 * ExternalPipe.WallThickness) ^ 3.0R) / 6.0R
            ExternalPipe.PlasticModulusXX = Math.Round(x0, CountryLookup.Project3D.GeneralInfo.RadiusDigits)
            ExternalPipe.TorsionalConstant = StrutFunctions.PipeJ(ExternalPipe.OuterDiameter, ExternalPipe.WallThickness, BinaryResources.GetInt(17))
        End Sub
        Public Function ReturnCoordinatePath(ByRef PCylc As Double, ByRef PCylt As Double, _
                                             ByRef B As Double,
                                             ByRef ActualFinalYoffset As Double) As List(Of SlabReinforcement.SlabPoint)
            ReturnCoordinatePath = New List(Of SlabReinforcement.SlabPoint)
            '*****************************************************
            If HasExternalPipe Then
                Dim DpCode As Double


                DpCode = ExternalPipe.OuterDiameter * 0.5R * B
                ReturnCoordinatePath = GeometryHelpers.SetCircularNodePath(DpCode, PCylc, PCylt, False)


            ElseIf HasExternalRC Then
                Dim DpCode As Double


                DpCode = ConcreteSection.Height * 0.5R * B
                ReturnCoordinatePath = GeometryHelpers.SetCircularNodePath(DpCode, PCylc, PCylt, False)


            Else


                Select Case SectionType


                    Case 0
                        Dim DpCode As Double


                        DpCode = PipeDiameter * 0.5R * B
                        ReturnCoordinatePath = GeometryHelpers.SetCircularNodePath(DpCode, PCylc, PCylt, False)


                    Case Else
                        Dim DpCode As Double


                        DpCode = PipeDiameter
                        ReturnCoordinatePath = GeometryHelpers.SetPathRect(DpCode, DpCode, PCylc, PCylt, ActualFinalYoffset, False)


                End Select


            End If
            '**************************************************


        End Function
        Public Sub ParametrizationConcreteDetailedSection(ByVal iType As Integer, ByRef GData As CountryLookup.ProjectModel)
            Me.PrimaryEnvelope = New SectionAnalysis.SectionState
            Dim PHI_MAT As Double
            PHI_MAT = CodeSettings.CodeSetting.Return_PHI_MAT(True, True)
            Me.ConcreteSection.SetFcFy(GData.Concrete, GData.RebarSteel)
            'Assigns the stress specificated by user to the RC_Frame
            Me.ConcreteSection.Pass_Fcd_Fyd(SlabDesign.MaterialCodes(iType))


            PrimaryEnvelope.SetFromConcreteSection(Me.ConcreteSection, 0.0R, True, True, True, 0, True, BinaryResources.GetInt(3), GData.Concrete, GData.RebarSteel, GData.GeneralInfo, GData)
            PrimaryEnvelope.GenerateEnvelope(GData.RebarSteel, GData.Concrete, Me.ConcreteSection, SlabDesign.MaterialCodes(iType), PHI_MAT, GData.GeneralInfo, False, False, 0.0R)


            Dim RCTension = New SectionModule.ConcreteSection(1)
            ConcreteSection.Copy(RCTension)


            RCTension.SetFcFy(GData.Concrete, GData.RebarSteel)
            RCTension.Pass_Fcd_Fyd(SlabDesign.MaterialCodes(iType))


            Me.SecondaryEnvelope = New SectionAnalysis.SectionState
            SecondaryEnvelope.SetFromConcreteSection(RCTension, BinaryResources.GetDouble(12), True, True, True, 0, True, BinaryResources.GetInt(3), GData.Concrete, GData.RebarSteel, GData.GeneralInfo, GData)


            Dim CopyEnvelope As Boolean = True


            If ConcreteSection.SteelBeams.Count > 0 Then
                If ConcreteSection.HasSteelBeams Then
                    For Each Psb In ConcreteSection.SteelBeams
                        If Psb.SteelSection.Type <> 1 And Psb.SteelSection.Type <> BinaryResources.GetInt(16) Then CopyEnvelope = False : Exit For
                    Next


                End If
            End If
            If CopyEnvelope Then
                GeometryHelpers.Array_Copy(PrimaryEnvelope.Strains, SecondaryEnvelope.Strains)
                GeometryHelpers.Array_Copy(PrimaryEnvelope.Capacities, SecondaryEnvelope.Capacities)
            Else
                SecondaryEnvelope.GenerateEnvelope(GData.RebarSteel, GData.Concrete, RCTension, SlabDesign.MaterialCodes(iType), PHI_MAT, GData.GeneralInfo, False, True, BinaryResources.GetDouble(12))
            End If


            GeometryHelpers.Array_Copy(Me.PrimaryEnvelope.Strains, Me.ConcreteSection.AxialLoads)
            GeometryHelpers.Array_Copy(Me.PrimaryEnvelope.Capacities, Me.ConcreteSection.BarDiametersY)
        End Sub
    End Class
    Partial Public Class PileModel
#Region "WINDOW"





        ' es la distancia a punta si se elimina la porcion oblicua inferior









        Public Const UNKPT As Integer = 7



        'When is FALSE this pile, dont have stiffness because is not on the "MAIN" pilegroup, but it have weight.



        Public Reference As String


        Public Contractor As String
        Public Notes As String


#Region "NOMENCLATURES"
        Public Const ColumnOne As Integer = 1
        Public Const NUDO As Integer = 2
        Public Const FourthColumn As Integer = 4
        Public Const SixthColumn As Integer = 6



        Public Const ListZero As Integer = 0
        Public Const ListOne As Integer = 1
        Public Const ListTwo As Integer = 2
        Public Const ListThree As Integer = 3
        Public Const ColumnSix As Integer = 6
        Public Const ListEight As Integer = 8
        Public Const ListNine As Integer = 9
        Public Const ListTen As Integer = 10
        Public Const ListEleven As Integer = 11
        Public Const ListTwelve As Integer = 12
        Public Const ListThirteen As Integer = 13
        Public Const ColumnTwentyTwo As Integer = 22


        Public Const ColumnZeroAlt As Integer = 0
        Public Const ColumnOneAlt As Integer = 1
        Public Const ColumnThreeAlt As Integer = 3
        Public Const SecondFour As Integer = 4
        Public Const SecondFive As Integer = 5


        Public Const IndexZero As Integer = 0
        Public Const IndexOne As Integer = 1


        Public Const OptionZero As Integer = 0
        Public Const OptionOne As Integer = 1
        Public Const OptionTwo As Integer = 2
        Public Const OptionThree As Integer = 3
        Public Const OptionSix As Integer = 6
        Public Const OptionSeven As Integer = 7
        Public Const OptionEight As Integer = 8
        Public Const OptionTen As Integer = 10
        Public Const OptionEleven As Integer = 11
        Public Const OptionTwelve As Integer = 12
        Public Const OptionThirteen As Integer = 13
        Public Const OptionFourteen As Integer = 14
        Public Const OptionFifteen As Integer = 15
        Public Const OptionSixteen As Integer = 16
        Public Const OptionSeventeen As Integer = 17


        Public Const StateZero As Integer = 0
        Public Const StateOne As Integer = 1
        Public Const StateTwo As Integer = 2


        Public Const KindOne As Integer = 1
        Public Const KindTwo As Integer = 2
        Public Const KindThree As Integer = 3
        Public Const KindFour As Integer = 4
        Public Const KindFive As Integer = 5
        Public Const KindSix As Integer = 6
        Public Const KindSeven As Integer = 7
        Public Const KindEight As Integer = 8


        Public Const GroupZero As Integer = 0
        Public Const GroupOne As Integer = 1
        Public Const GroupTwo As Integer = 2
        Public Const GroupThree As Integer = 3
        Public Const GroupFour As Integer = 4
        Public Const GroupFive As Integer = 5
        Public Const GroupSeven As Integer = 7
        Public Const GroupEight As Integer = 8
        Public Const GroupNine As Integer = 9
        Public Const GroupTen As Integer = 10
        Public Const GroupEleven As Integer = 11
        Public Const GroupTwelve As Integer = 12
        Public Const GroupThirteen As Integer = 13


        Public Const ItemZero As Integer = 0
        Public Const ItemOne As Integer = 1
        Public Const ItemTwo As Integer = 2
        Public Const ItemThree As Integer = 3
        Public Const ItemFour As Integer = 4
        Public Const ItemFive As Integer = 5
        Public Const ItemSix As Integer = 6
        Public Const ItemSeven As Integer = 7
        Public Const ItemEight As Integer = 8
        Public Const ItemNine As Integer = 9
        Public Const ItemTen As Integer = 10
        Public Const ItemEleven As Integer = 11
        Public Const ItemTwelve As Integer = 12
        Public Const ItemThirteen As Integer = 13
        Public Const ItemFourteen As Integer = 14
        Public Const ItemFifteen As Integer = 15
        Public Const ItemSixteen As Integer = 16
        Public Const ItemSeventeen As Integer = 17
        Public Const ItemEighteen As Integer = 18
        Public Const ItemNineteen As Integer = 19
        Public Const ItemTwenty As Integer = 20
        Public Const ItemTwentyOne As Integer = 21
        Public Const ItemTwentyTwo As Integer = 22


        Public Const ShoeDsCode As String = "SH DS"
        Public Const ShoeHppCode As String = "SH HPP"
        Public Const ShoeHptCode As String = "SH HPT"
        Public Const ShoeNoneCode As String = "SH NONE"
        Public Const ShoeOtherCode As String = "SH OTHER"
        Public Const ShoeUnknownCode As String = "SH UNK"
        Public Const SpcCpCode As String = "SPC CP"
        Public Const SpcCtdtCode As String = "SPC CTDT"
        Public Const SpcCttpCode As String = "SPC CTTP"
        Public Const SpcCttrCode As String = "SPC CTTR"
        Public Const SpcNoneCode As String = "SPC NONE"
        Public Const SpcOtherCode As String = "SPC OTHER"
        Public Const SpcRcCode As String = "SPC RC"
        Public Const SpcUnknownCode As String = "SPC UNK"
        Public Const SpoCsiCode As String = "SPO CSI"
        Public Const SpoCsoCode As String = "SPO CSO"
        Public Const SpoCsuCode As String = "SPO CSU"
        Public Const SpoNoneCode As String = "SPO NONE"
        Public Const SpoOtherCode As String = "SPO OTHER"
        Public Const SpoTwbCode As String = "SPO TWB"
        Public Const SpoUnknownCode As String = "SPO UNK"
        Public Const TipNoneCode As String = "T NONE"
        Public Const TipOtherCode As String = "T OTHER"
        Public Const TipPbCode As String = "T PB"
        Public Const TipPpCode As String = "T PP"
        Public Const TipUnknownCode As String = "T UNK"
        Public Const DrivingShoeLabel As String = "Driving Shoe"
        Public Const HPileThickenedLabel As String = "H-Pile Thickened Section"
        Public Const ShoeNoneLabel As String = "None"
        Public Const ShoeOtherLabel As String = "Other"
        Public Const ShoeUnknownLabel As String = "Unknown"
        Public Const ClosurePlateLabel As String = "Closure Plate"
        Public Const DriveTiteBootLabel As String = "Drive-Tite Boot"
        Public Const ConicalToeLabel As String = "Conical Toe - Pointed"
        Public Const ConicalToeRoundedLabel As String = "Conical Toe - Rounded"
        Public Const OtherLabel As String = "Other"
        Public Const RockCrusherLabel As String = "Rock Crusher"
        Public Const UnknownLabel As String = "Unknown"
        Public Const CuttingShoeInsideFit As String = "Cutting Shoe - Inside Fit"
        Public Const CuttingShoeUnknown As String = "Cutting Shoe - Unknown"
        Public Const SpoNoneLabel As String = "None"
        Public Const SpoOtherLabel As String = "Other"
        Public Const ThickerWallLabel As String = "Thicker Wall Bottom Section"
        Public Const SpoUnknownLabel As String = "Unknown"
        Public Const TipNoneLabel As String = "None"
        Public Const TipOtherLabel As String = "Other"
        Public Const PileBootLabel As String = "Pile Boot"
        Public Const PilePointLabel As String = "Pile Point"
        Public Const TipUnknownLabel As String = "Unknown"
#End Region 'NOMENCLATURES
#End Region 'Window


        Public Sub New()
            GeneralType = DefaultIndex
            Sections = New List(Of HelixPile.Lsection)
            LrcONLY = 0.0R
            Section = New HelixPlate2()
            PileTipPlugCondition = ColumnZero
            PileTypeDD = ColumnZero
            MyFins = New List(Of PileFinModule.PileFinArrangement)
            BottomCleanOutMethod = ColumnZero
            ConcretePlacementMethod = ColumnZero
            ConstructionCodeMethod = ColumnZero
            DeepFoundationTypeCode = ColumnZero
            DisplacementLocation = ColumnZero
            DriveSequenceCode = ColumnZero
            DriveSequence2Code = ColumnZero
            PileTipTreatment = ColumnZero
            DrillingFluid = ColumnZero
        End Sub 'NEW
        Public Function getNodeAtL(ByRef L As Double) As HelixPile.FEnode3D
            Dim returnValue As New HelixPile.FEnode3D(0, 0.0R, 0.0R, 0.0R, 0)


            If Angle = BinaryResources.GetDouble(198) Then
                returnValue.x = CoordX
                returnValue.y = CoordY
                returnValue.z = CoordZ - L


            Else 'NOT VERTICAL


                returnValue.x = CoordX - L * Math.Cos(GeometryHelpers.ToRadians(Angle)) * Math.Cos(GeometryHelpers.ToRadians(AnglePlan))
                returnValue.y = CoordY - L * Math.Cos(GeometryHelpers.ToRadians(Angle)) * Math.Sin(GeometryHelpers.ToRadians(AnglePlan))
                returnValue.z = CoordZ - L * Math.Sin(GeometryHelpers.ToRadians(Angle))


            End If


            Return returnValue
        End Function


    End Class




End Module
