''' <summary>
''' Turns model items into MemberForce result records by running a structural check on each item
''' under one fixed trial axial force. CalculateList passes each item to Calculate and keeps only
''' the results that are not Nothing. Calculate branches on item.TYPE. For 0 and 1 it copies the
''' project object found by Tag into a fresh instance, sizes its support arrays to the stage count,
''' sets every stage's axial force, runs that object's checks and reads the last stage. For 2 it
''' takes stored beam results at the item's first node and runs a steel beam check.
''' </summary>
Module ForceCalculation

    ''' <summary>
    ''' Calculate fills the capacity, ratio and position fields; Ordinal, Index and Force keep their
    ''' default values there.
    ''' </summary>
    Public Class MemberForce
        Public Ordinal, Index As Integer
        Public Force, Moment, Shear, StressRatio, StrAllowable, GeoAllowable, StrUltimate, GeoUltimate, AllowableLoad, UltimateLoad As Double
        Public POS As SlabReinforcement.SlabPoint
        ''' <summary>
        ''' POS is created up front so Calculate can assign POS.X, POS.Y and POS.Z without a null
        ''' check.
        ''' </summary>
        Public Sub New()
            POS = New SlabReinforcement.SlabPoint
        End Sub

    End Class
    Public Class ForceCalculator
        Public Shared IsEnabled As Boolean

        ''' <summary>
        ''' Output keeps input order, but items for which Calculate returns Nothing are dropped, so
        ''' result positions need not match item positions; an empty input gives an empty list.
        ''' </summary>
        Public Shared Function CalculateList(ByRef items As List(Of ModelData.ModelItem), ByRef project As CountryLookup.ProjectModel, ByRef calcDate As Date, ByRef state As Object) As List(Of ForceCalculation.MemberForce)
            Dim SelfWeight_LoadList As New List(Of ForceCalculation.MemberForce)

            For Each MyItem In items
                Dim SelfWeightLoad As ForceCalculation.MemberForce = ForceCalculation.ForceCalculator.Calculate(MyItem, project, calcDate, state)
                If SelfWeightLoad IsNot Nothing Then SelfWeight_LoadList.Add(SelfWeightLoad)
            Next

            Return SelfWeight_LoadList
        End Function

        ''' <summary>
        ''' Returns Nothing when the Tag has no match, the data is not ready or no result point is
        ''' found; a TYPE other than 0, 1 or 2 falls through and returns a MemberForce with all
        ''' defaults.
        ''' </summary>
        Public Shared Function Calculate(ByRef item As ModelData.ModelItem, ByRef project As CountryLookup.ProjectModel, ByRef calcDate As Date, ByRef state As Object) As ForceCalculation.MemberForce

            Dim MyLoad As New ForceCalculation.MemberForce
            ' Read once and used as the trial axial force: for every stage in cases 0 and 1, and
            ' as RES.AxialForce in case 2.
            Dim Kx As Double = BinaryResources.GetDouble(88)

            Select Case item.TYPE
                Case 0
                    ' A negative index means no anchor carries this Tag.
                    Dim MyId As System.Int32 = AnchorModule2.Anchor.ReturnIndexFromTag(project.Anchors, item.Tag)
                    If MyId < 0 Then Return Nothing
                    ' LC_Upper is the last stage index: with four entries in IsActive it is 3, so
                    ' stages 0 to 3 are loaded and every result below is read at index 3.
                    Dim LC_Upper As System.Int32 = project.Anchors(MyId).IsActive.GetUpperBound(0)
                    ' The checks run on a separate instance filled by CopyTo, and all results are
                    ' read from that instance.
                    Dim CurrentWall As AnchorModule2.Anchor = New AnchorModule2.Anchor(False, project)
                    project.Anchors(MyId).CopyTo(CurrentWall, True)

                    ' Both resize calls below take MySupport, so it must exist first.
                    If CurrentWall.MySupport Is Nothing Then CurrentWall.MySupport = New SoilReinforcement.Support 'Allow Housing Support and Freedom Setting

                    ' Sizing to LC_Upper must happen before the force loop, so that
                    ' AxialForces(lc) and the reads at LC_Upper stay in range.
                    SoilReinforcement.Redim_Support_Nstages(CurrentWall.MySupport, LC_Upper, 0)
                    SoilReinforcement.REDIM_Support_Results(LC_Upper, CurrentWall.MySupport, False, project.Slabs, project.GeneralInfo)

                    'Set Force
                    For lc = 0 To LC_Upper
                        CurrentWall.MySupport.AxialForces(lc) = Kx
                    Next

                    ' Must follow the force loop; the arrays read next are the ones present after
                    ' this call.
                    CurrentWall.PerformStructuralChecks(MyId, project)                     'Do the structural Calculations

                    ' The MemberForce fields are reused: Shear holds the subgrade reaction and
                    ' Moment holds the structural utilization.
                    MyLoad.Shear = CurrentWall.MySupport.SubgradeReactions(LC_Upper) 'Geotechnical Factor of Safety
                    MyLoad.Moment = CurrentWall.MySupport.UtilizationStr(LC_Upper) 'Structural Factor of Safety
                    MyLoad.StressRatio = CurrentWall.MySupport.StressCheck(LC_Upper)  'Structural Stress Check

                    ' The position comes from the stored anchor in project.Anchors, not from the
                    ' copy, and only the first returned node is used, so at least one node must
                    ' come back.
                    Dim MyStartEndNodes As List(Of NodeTools.Node) = project.Anchors(MyId).GetStartEndNodes(project.DesignSections, project.Nodes, 0, project.Walers, project.WallPerimeters, True, project) 'Get the wall Start and End Nodes
                    MyLoad.POS.X = MyStartEndNodes(0).X
                    MyLoad.POS.Y = MyStartEndNodes(0).Y
                    MyLoad.POS.Z = MyStartEndNodes(0).Z

                    MyLoad.GeoAllowable = CurrentWall.MySupport.PallGEO(LC_Upper)
                    MyLoad.GeoUltimate = CurrentWall.MySupport.PultGEO(LC_Upper)

                    MyLoad.StrAllowable = CurrentWall.MySupport.PallSTR(LC_Upper)
                    MyLoad.StrUltimate = CurrentWall.MySupport.PultSTR(LC_Upper)
                    MyLoad.AllowableLoad = CurrentWall.MySupport.Pall(LC_Upper)
                    MyLoad.UltimateLoad = CurrentWall.MySupport.Pult(LC_Upper)
                Case 1
                    Dim MyId As System.Int32 = StrutHelpers.Strut.ReturnIndexFromTag(project.Struts, item.Tag)
                    If MyId < 0 Then Return Nothing
                    Dim LC_Upper As System.Int32 = project.Struts(MyId).IsActive.GetUpperBound(0)
                    Dim CurrentSlab As StrutHelpers.Strut = New StrutHelpers.Strut(False, project)
                    project.Struts(MyId).CopyTo(CurrentSlab, True)

                    If CurrentSlab.MySupport Is Nothing Then CurrentSlab.MySupport = New SoilReinforcement.Support 'Allow Housing Support and Freedom Setting

                    SoilReinforcement.Redim_Support_Nstages(CurrentSlab.MySupport, LC_Upper, 0)
                    SoilReinforcement.REDIM_Support_Results(LC_Upper, CurrentSlab.MySupport, False, project.Slabs, project.GeneralInfo)

                    For lc = 0 To LC_Upper
                        CurrentSlab.MySupport.AxialForces(lc) = Kx
                    Next

                    ' Finds the design section through a chain: the strut's WL1_Index selects a
                    ' waler, its WP_Index a wall perimeter, and that perimeter's DS_Index the
                    ' section.
                    Dim MyDS_Index As System.Int32 = project.WallPerimeters(project.Walers(CurrentSlab.WL1_Index).WP_Index).DS_Index 'Get the Support DesignSection INdex
                    CurrentSlab.PerformStructuralChecks(project.DesignSections(MyDS_Index), MyId, project, Nothing)

                    MyLoad.Shear = CurrentSlab.MySupport.SubgradeReactions(LC_Upper) 'Geotechnical Factor of Safety
                    MyLoad.Moment = CurrentSlab.MySupport.UtilizationStr(LC_Upper) 'Structural Factor of Safety
                    MyLoad.StressRatio = CurrentSlab.MySupport.StressCheck(LC_Upper)  'Structural Stress Check

                    ' Unlike case 0, the nodes come from the working copy, evaluated at LC_Upper.
                    Dim MyStartEndNodes As List(Of NodeTools.Node) = CurrentSlab.GetStartEndNodes(LC_Upper, project.Nodes, project.GeneralInfo, project.Walers, True, project, False, False) 'Get the wall Start and End Nodes
                    MyLoad.POS.X = MyStartEndNodes(0).X
                    MyLoad.POS.Y = MyStartEndNodes(0).Y
                    MyLoad.POS.Z = MyStartEndNodes(0).Z

                    MyLoad.GeoAllowable = CurrentSlab.MySupport.PallGEO(LC_Upper)
                    MyLoad.GeoUltimate = CurrentSlab.MySupport.PultGEO(LC_Upper)

                    MyLoad.StrAllowable = CurrentSlab.MySupport.PallSTR(LC_Upper)
                    MyLoad.StrUltimate = CurrentSlab.MySupport.PultSTR(LC_Upper)
                    MyLoad.AllowableLoad = CurrentSlab.MySupport.Pall(LC_Upper)
                    MyLoad.UltimateLoad = CurrentSlab.MySupport.Pult(LC_Upper)

                Case 2

                    Dim CurrentWales_index As System.Int32 = WalerAnalysis.Waler.ReturnIndexFromTag(project.Walers, item.Tag)
                    If CurrentWales_index < 0 Then Return Nothing
                    ' Stored waler results are used only when AllSectionsReset is set.
                    If Not project.AllSectionsReset Then Return Nothing
                    Dim LC_LowerBound As System.Int32 = project.ActiveStage

                    ' Only the first node's x is used; it is the distance along the waler where
                    ' the result point is searched.
                    Dim MyX_AxisPosition As Double = item.Nodes(0).Node.x 'Get the Vertex 
                    Dim CurrentWales As WalerAnalysis.Waler = project.Walers(CurrentWales_index) 'Get the Wales
                    Dim iAtX As System.Int32 = CurrentWales.Find_iAtX(MyX_AxisPosition) ' Find the index of the support position
                    If iAtX < 0 Then Return Nothing
                    ' Clamps the active stage to the last stored result set: with ActiveStage 5
                    ' and results up to index 3, stage 3 is used.
                    LC_LowerBound = Math.Min(LC_LowerBound, CurrentWales.Results.RES.GetUpperBound(0)) 'Check if the smallest LC_Value is smaller than the maximum shear values exist
                    Dim RES As New BeamLoadFunctions.BeamLoad 'Allocate Results container
                    ' Takes the larger magnitude of the two end values at the point: MI = -12 and
                    ' MJ = 8 give 12.
                    RES.MomentX = Math.Max(Math.Abs(CurrentWales.Results.RES(LC_LowerBound).MI(iAtX)), Math.Abs(CurrentWales.Results.RES(LC_LowerBound).MJ(iAtX))) 'Get the Max Moment
                    RES.ShearX = Math.Max(Math.Abs(CurrentWales.Results.RES(LC_LowerBound).VI(iAtX)), Math.Abs(CurrentWales.Results.RES(LC_LowerBound).VJ(iAtX))) 'Get the Max Transverse Shear
                    RES.ShearY = Math.Max(Math.Abs(CurrentWales.Results.RES(LC_LowerBound).VI(iAtX)), Math.Abs(CurrentWales.Results.RES(LC_LowerBound).VJ(iAtX))) 'Get the Max Axial Strain
                    ' RES.MomentY is never set here, so it is passed to the check at its default.
                    RES.AxialForce = Kx 'Add the support force in the Moment Calculation
                    Dim MySupportRes As New SteelBeamXml.BeamCheckData
                    MySupportRes.Kx = BinaryResources.GetDouble(9)
                    MySupportRes.Ky = BinaryResources.GetDouble(9)
                    MySupportRes.FlexuralCapacity = BinaryResources.GetDouble(9)
                    MySupportRes.ShearCapacity = BinaryResources.GetDouble(9)
                    MySupportRes.Eccentricity = BinaryResources.GetDouble(9)
                    MySupportRes.PhiFactor = BinaryResources.GetDouble(198)

                    MySupportRes.IsSwayFrame = True
                    ' Unbraced lengths come from the same stage and result point as the forces.
                    MySupportRes.Lb = CurrentWales.Results.RES(LC_LowerBound).Lub(iAtX)
                    MySupportRes.Lx = CurrentWales.Results.RES(LC_LowerBound).Lux(iAtX)
                    MySupportRes.Ly = CurrentWales.Results.RES(LC_LowerBound).Luy(iAtX)


                    ' Only section type 0 is checked; any other type makes Calculate return
                    ' Nothing.
                    Select Case CurrentWales.WalerSectionType
                        Case 0
                            Dim CurrentSection As WaleSectionModule.WaleSection = project.DesignLoads(CurrentWales.WS_Index) 'Get the Section
                            Dim CurrentSectionConcreteRes As New SteelDesignChecks.BeamChecker 'Get respecting Section Results
                            Dim ConcreteSteelRes As New FormulaFormatting.FractionBuilder
                            ' FS scales every force passed to the check and divides Pa for the
                            ' allowable values below.
                            Dim FS As Double = CurrentWales.Results.RES(LC_LowerBound).FS(iAtX) 'Get the Real Force at this particular setting
                            ' Pa, StressCheck and StressCheckV are read from MySupportRes after
                            ' this call.
                            CurrentSectionConcreteRes.Mall_SteelBeam(CurrentSection.BM, SteelCodes.CodeRecords(project.DesignSections(0).MySteelCode), MySupportRes, FS * RES.AxialForce, project.GeneralInfo.UnitSystem, RES.MomentX, RES.MomentY, False, CurrentSection.SteelMatIndex, ConcreteSteelRes, FS * RES.ShearX, project.GeneralInfo, FS * RES.ShearY, Nothing) 'Check Moment Capacity of Waler for temporary Supports

                            Dim MyStartEndNodes As List(Of NodeTools.Node) = CurrentWales.GetStartEndNodes(project.Nodes, project.Connectors, project.WallPerimeters, project.Walers, True)

                            ' Places the point at distance x along the start-to-end line: start
                            ' (0,0,0), end (10,0,0) and x = 4 give (4,0,0); a zero length gives
                            ' non-finite coordinates.
                            Dim MyVectorLength As Double = GeometryHelpers.Node_Distance(MyStartEndNodes(0), MyStartEndNodes(1)) 'Find the Projection on the Surface
                            MyLoad.POS.X = MyStartEndNodes(0).X + MyX_AxisPosition / MyVectorLength * (MyStartEndNodes(1).X - MyStartEndNodes(0).X)
                            MyLoad.POS.Y = MyStartEndNodes(0).Y + MyX_AxisPosition / MyVectorLength * (MyStartEndNodes(1).Y - MyStartEndNodes(0).Y)
                            MyLoad.POS.Z = MyStartEndNodes(0).Z + MyX_AxisPosition / MyVectorLength * (MyStartEndNodes(1).Z - MyStartEndNodes(0).Z)

                            ' One capacity Pa feeds the geotechnical, structural and overall
                            ' pairs: with Pa = 200 and FS = 2 each allowable is 100 and each
                            ' ultimate is 200.
                            MyLoad.GeoAllowable = MySupportRes.Pa / FS
                            MyLoad.GeoUltimate = MySupportRes.Pa
                            MyLoad.StrAllowable = MySupportRes.Pa / FS
                            MyLoad.StrUltimate = MySupportRes.Pa
                            MyLoad.AllowableLoad = MySupportRes.Pa / FS
                            MyLoad.UltimateLoad = MySupportRes.Pa
                            ' Moment and StressRatio both hold the larger of the two stress
                            ' checks.
                            MyLoad.Moment = Math.Max(MySupportRes.StressCheck, MySupportRes.StressCheckV)
                            MyLoad.StressRatio = Math.Max(MySupportRes.StressCheck, MySupportRes.StressCheckV)
                        Case Else
                            Return Nothing
                    End Select

            End Select

            Return MyLoad
        End Function
    End Class


End Module
