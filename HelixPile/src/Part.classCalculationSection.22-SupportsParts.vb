Partial Friend Module SummaryTableBuilder

Partial Public Class DesignSection

#Region "Fields"
#End Region

    Public Function GetSupportByTag(ByRef MyTag As String) As SoilReinforcement.Support
        If Supports2 Is Nothing Then Return Nothing
        For Each Support In Supports2
            If Support.Tag = MyTag Then Return Support
        Next
        Return Nothing
    End Function
#Region "Tunnels"

    ''' <summary>
    ''' Returns the tunnel instance having the provided tag.
    ''' </summary>
    ''' <param name="MyTag"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetTunnelInstanceByTag(ByRef MyTag As String) As TunnelData.TunnelModel
        If DistributedLoads Is Nothing Then Return Nothing
        For Each Instance As TunnelData.TunnelModel In DistributedLoads
            If Instance.Tag = MyTag Then Return Instance
        Next
        Return Nothing
    End Function
#End Region
#Region "General"
    Public Function GetSupportElementByTag(ByRef MyTag As String) As SupportElements.SupportElement
        If Surcharges2 Is Nothing Then Return Nothing
        For Each Support In Surcharges2
            If Support.Tag = MyTag Then Return Support
        Next
        Return Nothing
    End Function
#End Region
#Region "Move"
    Public Sub MoveDX(ByRef DX As Double)
        For iw = 0 To GetNumberOfWalls()
            Walls(iw).MyWall.X += DX
            For istage = 0 To GetNumberOfStages()
                Walls(iw).Stages(istage).MoveDX(DX)
            Next
        Next

        For Each MyMarker In Anchors
            MyMarker.Move(DX, 0)
        Next

        For Each MyWL In LineLoads
            MyWL.XPosition += DX
        Next

        For Each MyS In Surcharges
            MyS.X1 += DX
            MyS.X2 += DX
        Next

        For Each Ml In MomentLoads
            Ml.X += DX
        Next

        For Each sne In Surcharges2
            sne.Footing.Element.MyPile.X += DX
        Next

        For Each s In Supports2
            s.BaseOffset += DX
        Next

        For Each instance As TunnelData.TunnelModel In DistributedLoads
            instance.CenterX += DX
        Next

        For Each train In Trains
            train.CenterX += DX
        Next
        ProjectInfo.Left += DX
        ProjectInfo.Right += DX
        Me.Geometry.Left += DX
        Me.Geometry.Right += DX
    End Sub
#End Region
#Region "Settings"
    ''' <summary>
    ''' Sets for all SoilZones the Soil's indexes.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SetSoilZoneSettings()
        Dim NumOfStages = GetNumberOfStages()
        For Each SZ In SoilZones
            SZ.SetSoilIndexesForAllStages(NumOfStages)
        Next
    End Sub

    Public Function GetStageNumberOnDate(ByRef myDate As Date) As Integer
        Dim mdate = myDate.ToOADate
        For istage = Walls(0).Stages.Count - 1 To 0 Step -1

            If Walls(0).Stages(istage).Stage_StartDate.ToOADate <= mdate Then
                Return istage
            End If
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Sets for all StoneColumns the Soil's indexes.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SetStoneColumnSettings()
        Dim NumOfStages = GetNumberOfStages()
        For Each SC In StoneColumns
            SC.Zone.SetSoilIndexesForAllStages(NumOfStages)
        Next
    End Sub

#End Region
#Region "Design Section Links"
    Shared Function ListOfLinkedDS(ByRef DesignSections() As DesignSection, ByRef MyIndex As Integer) As List(Of Integer)
        Dim myList As New List(Of Integer)
        Dim ParentIndex = GetMyDSparent(DesignSections, MyIndex)
        myList.Add(ParentIndex)
        For iDS = 0 To DesignSections.GetUpperBound(0)
            If DesignSections(iDS).LinkToDesignSection = True And DesignSections(iDS).LinkIndex = ParentIndex Then
                myList.Add(iDS)
            End If
        Next
        Return myList
    End Function
#End Region

#Region "Pass variables to Design Sections"
    Public Sub PassToDS_WallSec_Mat(ByRef RebarMaterials() As MaterialRoutines.Material, ByRef ConcreteMaterials() As MaterialRoutines.Material, ByRef SteelMaterials() As MaterialRoutines.Material, ByRef ds As CountryLookup.ProjectModel)
        Try
            Dim number_of_materials = ds.RebarSteel.GetUpperBound(0)
            For i = 0 To ds.Slots.GetUpperBound(0)
                ds.Slots(i).RebarMatIndex = Math.Min(ds.Slots(i).RebarMatIndex, number_of_materials)
                ds.Slots(i).YieldStrength = ds.RebarSteel(ds.Slots(i).RebarMatIndex).Stresses(0)
            Next
        Catch ex As Exception
        End Try
        Try
            For iw = 0 To GetNumberOfWalls()
                If UseRT_Wall(iw) = True Then
                    Dim id = MyRT_WallIndex(iw)
                    Copy_RT_Wall(ds.WallDataItems(id), Walls(iw).TieRods)
                    Set_RT_WallPath(Walls(iw).TieRods, Walls(iw).MyWall, ProjectInfo, ds)
                End If
            Next
        Catch ex As Exception
        End Try


    End Sub
#End Region

    ''' <summary>
    ''' Computes the Stiffness EI of the Strut defined by its MyStrutType, with respect to the unit system of the current calculation model. 
    ''' </summary>
    ''' <param name="MyStrut">The Strut input parameters</param>
    ''' <param name="IsStrut">True: if for a strut. False: if for a raker</param>
    ''' <param name="STRUTmatPure">Materials for the pure steel. If Single Member doesn't matter. False: if the pure material not used e.g. compund material for concrete and steel</param>
    ''' <returns>Double type </returns>
    ''' <remarks></remarks>
    Public Function GetStrutRakerEI(ByRef MyStrut As SoilReinforcement.Support, ByRef IsStrut As Boolean, ByRef STRUTmatPure() As StrutFunctions.StrutSection, ByRef ConcreteMaterials() As MaterialRoutines.Material) As Double
        Dim IsDoubleMember As Boolean = False
        If Me.ShapeType = 3 Then IsDoubleMember = True
        Dim MyIndex = Math.Min(MyStrut.Index, STRUTmatPure.GetUpperBound(0))
        Return GetStrutRakerEI(MyStrut, STRUTmatPure(MyIndex), IsStrut, IsDoubleMember, ConcreteMaterials)
    End Function

    ''' <summary>
    ''' Computes the Stiffness EI of the Strut defined by its MyStrutType, with respect to the unit system of the current calculation model. 
    ''' </summary>
    ''' <param name="MyStrut">The Strut input parameters</param>
    ''' <param name="IsStrut">True: if for a strut. False: if for a raker</param>
    ''' <param name="STRUTmatPure">Materials for the pure steel. If Single Member doesn't matter. False: if the pure material not used e.g. compund material for concrete and steel</param>
    ''' <returns>Double type </returns>
    ''' <remarks></remarks>
    Public Function GetStrutRakerEI(ByRef MyStrut As SoilReinforcement.Support, ByRef STRUTmatPure As StrutFunctions.StrutSection, ByRef IsStrut As Boolean, ByRef IsDoubleMember As Boolean, ByRef ConcreteMaterials() As MaterialRoutines.Material) As Double
        Dim MyIndex = STRUTmatPure.SteelMatIndex
        MyIndex = Math.Min(MyIndex, ConcreteMaterials.GetUpperBound(0))
        Dim ConMat = ConcreteMaterials(MyIndex).ElasticModulus
        Dim dd = ProjectInfo.UnitSystem
        If ProjectInfo.UnitSystem > 2 Then
            Dim aa = 1 / (ProjectInfo.Span ^ 4)
        End If
        GetStrutRakerEI = STRUTmatPure.BeamData.Ixx
        If STRUTmatPure.IsDoubleMember = True Then GetStrutRakerEI *= 2
        Dim CosAngle As Double = 1
        If IsDoubleMember = True Then
            CosAngle = Math.Abs(Math.Cos(MyStrut.AnglePlane * Math.PI / 180))
            GetStrutRakerEI *= CosAngle
            Dim MM As String
            MM = "Acos@(" & GeometryHelpers.CaptionText & "" & Math.Round(MyStrut.AnglePlane, 2) & "@)="
            MM = "Acos@(" & GeometryHelpers.CaptionText & "@)="
        End If

        Dim alpha As Double = MyStrut.StiffAdjustPercent / 100
        If MyStrut.AdjustStiffness = False Then alpha = 1
        GetStrutRakerEI = GetStrutRakerEI * alpha

        If IsStrut = True Then
            GetStrutRakerEI *= 1 / MyStrut.Spacing
        End If

        Return GetStrutRakerEI * ConMat * ProjectInfo.Ratio * Math.Pow(ProjectInfo.Span, 2)
    End Function

    ''' <summary>
    ''' Computes the axial rigidity defined by its MyStrutType, with respect to the unit system of the current calculation model. 
    ''' </summary>
    ''' <param name="MyStrut">The Strut input parameters</param>
    ''' <param name="IsStrut">True: if for a strut. False: if for a raker</param>
    ''' <param name="STRUTmat"></param>
    ''' <returns>Double type EA of Strut (considering the double members or not, and the adjust Stiffness dimension)</returns>
    ''' <remarks></remarks>
    Public Function GetStrutRakerEA(ByRef MyStrut As SoilReinforcement.Support, ByRef IsStrut As Boolean, ByRef STRUTmat As StrutFunctions.StrutSection(), ByRef ConcreteMaterials() As MaterialRoutines.Material) As Double
        Dim IsDoubleMember As Boolean = False
        If Me.ShapeType = 3 Then IsDoubleMember = True


        Dim mymindex = Math.Min(MyStrut.Index, STRUTmat.GetUpperBound(0))
        Return GetStrutRakerEA(MyStrut, STRUTmat(mymindex), IsStrut, IsDoubleMember, ConcreteMaterials)
    End Function

    ''' <summary>
    ''' Computes the axial rigidity defined by its MyStrutType, with respect to the unit system of the current calculation model. 
    ''' </summary>
    ''' <param name="MyStrut">The Strut input parameters</param>
    ''' <param name="IsStrut">True: if for a strut. False: if for a raker</param>
    ''' <param name="STRUTmatPure">Materials for the pure steel. If Single Member doesn't matter. False: if the pure material not used e.g. compund material for concrete and steel</param>
    ''' <returns>Double type EA of Strut (considering the double members or not, and the adjust Stiffness dimension)</returns>
    ''' <remarks></remarks>
    Public Function GetStrutRakerEA(ByRef MyStrut As SoilReinforcement.Support, ByRef STRUTmatPure As StrutFunctions.StrutSection, ByRef IsStrut As Boolean, ByRef IsDoubleMember As Boolean, ByRef ConcreteMaterials() As MaterialRoutines.Material) As Double
        Dim MyS = STRUTmatPure.SteelMatIndex
        MyS = Math.Min(MyS, ConcreteMaterials.GetUpperBound(0))
        Dim ConMat = ConcreteMaterials(MyS).ElasticModulus

        Dim dd = ProjectInfo.UnitSystem
        If ProjectInfo.UnitSystem > 2 Then
            Dim aa = 1 / (ProjectInfo.Span ^ 2)
        End If
        GetStrutRakerEA = STRUTmatPure.BeamData.A
        If STRUTmatPure.IsDoubleMember = True Then GetStrutRakerEA *= 2
        Dim CosAngle As Double = 1
        If IsDoubleMember = True Then
            CosAngle = Math.Abs(Math.Cos(MyStrut.AnglePlane * Math.PI / 180))
            GetStrutRakerEA *= CosAngle
            Dim MM As String
            MM = "Acos@(" & GeometryHelpers.CaptionText & "" & Math.Round(MyStrut.AnglePlane, 2) & "@)="
            MM = "Acos@(" & GeometryHelpers.CaptionText & "@)="
        End If

        Dim alpha As Double = MyStrut.StiffAdjustPercent / 100
        If MyStrut.AdjustStiffness = False Then alpha = 1
        GetStrutRakerEA = GetStrutRakerEA * alpha

        If IsStrut = True Then
            GetStrutRakerEA *= 1 / MyStrut.Spacing
        End If

        Return GetStrutRakerEA * ConMat * ProjectInfo.Ratio
    End Function
    ''' <summary>
    ''' Computes the axial rigidity defined by its MyStrutType, with respect to the unit system of the current calculation model. 
    ''' </summary>
    ''' <param name="MyTieback">The tieback input parameters</param>
    ''' <param name="IsStrut">True: if for a strut. False: if for a raker</param>
    ''' <param name="STRUTmat"></param>
    ''' <returns>Double type EA of Strut (considering the double members or not, and the adjust Stiffness dimension)</returns>
    ''' <remarks></remarks>
    Public Function GetTiebackEA(ByRef MyTieback As SoilReinforcement.Support, ByRef IsStrut As Boolean, ByRef Tiebacks() As Calculations.Tieback, ByRef STRUTmat As MaterialRoutines.Material()) As Object
        Dim IsDoubleMember As Boolean = False
        If Me.ShapeType = 3 Then IsDoubleMember = True

        Dim TiebackEA As Double
        Dim MyTiebackIndex = Math.Min(MyTieback.Index, Tiebacks.GetUpperBound(0))
        Dim alpha As Double = MyTieback.StiffAdjustPercent / 100
        Dim AfreeForCalculation = Tiebacks(MyTiebackIndex).Afree
        Dim RebarMatIndex = Tiebacks(MyTiebackIndex).RebarMatIndex
        Dim ReBarMat = STRUTmat(RebarMatIndex).ElasticModulus
        Dim dd = ProjectInfo.UnitSystem
        If ProjectInfo.UnitSystem > 2 Then
            Dim aa = 1 / (ProjectInfo.Span ^ 2)
        End If
        TiebackEA = Tiebacks(MyTiebackIndex).Afree
        Dim CosAngle As Double = 1
        If IsDoubleMember = True Then
            CosAngle = Math.Abs(Math.Cos(MyTieback.AnglePlane * Math.PI / 180))
            TiebackEA *= CosAngle
            Dim MM As String
            MM = "Acos@(" & GeometryHelpers.CaptionText & "" & Math.Round(MyTieback.AnglePlane, 2) & "@)="
            MM = "Acos@(" & GeometryHelpers.CaptionText & "@)="
        End If
        If MyTieback.AdjustStiffness = False Then alpha = 1
        TiebackEA *= alpha
        If IsStrut = True Then
            TiebackEA *= 1 / MyTieback.Spacing
        End If
        Return TiebackEA * ReBarMat * ProjectInfo.Ratio

    End Function
    ''' <summary>
    ''' Computes the axial rigidity defined by its MyStrutType, with respect to the unit system of the current calculation model. 
    ''' </summary>
    ''' <param name="Mysoilnail">The tieback input parameters</param>
    ''' <param name="IsStrut">True: if for a strut. False: if for a raker</param>
    ''' <param name="STRUTmat"></param>
    ''' <returns>Double type EA of Strut (considering the double members or not, and the adjust Stiffness dimension)</returns>
    ''' <remarks></remarks>
    Public Function GetSoilNailEA(ByRef Mysoilnail As SlopeStability2.SoilNail, ByRef IsStrut As Boolean, ByRef Tiebacks() As Calculations.Tieback, ByRef STRUTmat As MaterialRoutines.Material()) As Object
        Dim GetTiebackEA As Double
        Dim asd = Me.ShapeType
        Dim MyTiebackIndex = Math.Min(Mysoilnail.TiebackIndex, Tiebacks.GetUpperBound(0))
        Dim alpha As Double = 1
        Dim AfreeForCalculation = Tiebacks(MyTiebackIndex).Afree
        Dim RebarMatIndex = Tiebacks(MyTiebackIndex).RebarMatIndex
        Dim ReBarMat = STRUTmat(RebarMatIndex).ElasticModulus
        Dim dd = ProjectInfo.UnitSystem
        If ProjectInfo.UnitSystem > 2 Then
            Dim aa = 1 / (ProjectInfo.Span ^ 2)
        End If
        GetTiebackEA = Tiebacks(MyTiebackIndex).Afree

        GetTiebackEA *= alpha
        If IsStrut = True Then
            GetTiebackEA *= 1 / Mysoilnail.Spacing
        End If
        Return GetTiebackEA * ReBarMat * ProjectInfo.Ratio

    End Function
    ''' <summary>
    '''  Computes the Diameter dfix of the tie back. 
    '''  Computes the Young's Modulus of grout . 
    ''' </summary>
    ''' <param name="MyTieback">The tieback input parameters</param>
    ''' <param name="IsStrut">True: if for a strut. False: if for a raker</param>
    '''  <param name="GroutE">Young's Modulus of grout /unit system of project</param>
    '''  <param name="Dfix">Diameter of the tie back</param>
    ''' <remarks></remarks>
    Public Sub GetTiebackEAgrout(ByRef MyTieback As SoilReinforcement.Support, ByRef GroutE As Double, ByRef Dfix As Double, ByRef IsStrut As Boolean, ByRef Tiebacks() As Calculations.Tieback, ByRef ConcreteMaterials() As MaterialRoutines.Material)
        Dim MyTiebackIndex = Math.Min(MyTieback.Index, Tiebacks.GetUpperBound(0))
        Dfix = Math.PI * (Tiebacks(MyTiebackIndex).Dfix ^ 2) / 4 * (ProjectInfo.Span ^ 2)
        'Young's Modulus of grout
        If ProjectInfo.UnitSystem = 1 Or ProjectInfo.Finish = ProjectInfo.Revision Then
            GroutE = ConcreteMaterials(Tiebacks(MyTiebackIndex).ConcMatIndex).ElasticModulus / (ProjectInfo.Span ^ 2)
        Else
            GroutE = ConcreteMaterials(Tiebacks(MyTiebackIndex).ConcMatIndex).ElasticModulus * ProjectInfo.Width
        End If

        If IsStrut = True Then
            Dfix *= 1 / MyTieback.Spacing
        End If

    End Sub

    ''' <summary>
    '''  Computes the Diameter dfix of the soilnail . 
    '''  Computes the Young's Modulus of grout . 
    ''' </summary>
    ''' <param name="MyTieback">The tieback input parameters</param>
    ''' <param name="IsStrut">True: if for a strut. False: if for a raker</param>
    '''  <param name="GroutE">Young's Modulus of grout /unit system of project</param>
    '''  <param name="Dfix">Diameter of the tie back</param>
    ''' <remarks></remarks>
    Public Sub GetsoilnailEAgrout(ByRef MyTieback As SlopeStability2.SoilNail, ByRef GroutE As Double, ByRef Dfix As Double, ByRef IsStrut As Boolean, ByRef Tiebacks() As Calculations.Tieback, ByRef ConcreteMaterials() As MaterialRoutines.Material)
        Dim MyTiebackIndex = Math.Min(MyTieback.TiebackIndex, Tiebacks.GetUpperBound(0))
        Dfix = Math.PI * (Tiebacks(MyTiebackIndex).Dfix ^ 2) / 4 * (ProjectInfo.Span ^ 2)
        'Young's Modulus of grout
        If ProjectInfo.UnitSystem = 1 Or ProjectInfo.Finish = ProjectInfo.Revision Then
            GroutE = ConcreteMaterials(Tiebacks(MyTiebackIndex).ConcMatIndex).ElasticModulus / (ProjectInfo.Span ^ 2)
        Else
            GroutE = ConcreteMaterials(Tiebacks(MyTiebackIndex).ConcMatIndex).ElasticModulus * ProjectInfo.Width
        End If

        If IsStrut = True Then
            Dfix *= 1 / MyTieback.Spacing
        End If

    End Sub

#Region "Insert Water Pressures"
    Public Sub PlaceNetWaterPressures()
        Dim My_NumberOfWalls = GetNumberOfWalls()
        For iw = 0 To My_NumberOfWalls
            Dim NumberOfStages = GetNumberOfStages()
            For istage = 0 To NumberOfStages
                If Walls(0).Stages(istage).IsCalculated = True Then
                    Place_NetWaterPressuresToWall(istage, Walls(iw).Settings, Walls(iw).Stages(istage).DR_Side, 1, 1, True)
                    HydraulicGradient_Calculate(Walls(iw).Settings, istage, Walls(iw).Stages(istage).WaterData, ProjectInfo, Walls(0).MyWall, Walls(iw).Stages(istage), Me)
                End If


            Next
        Next




    End Sub

#End Region

    ''' <summary>
    ''' Returns the first stage in which the support is active, or -1 if it is never active.
    ''' </summary>
    ''' <param name="MySupport"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetSupportFirstStage(ByRef MySupport As SoilReinforcement.Support) As Integer
        For i_STG = 0 To MySupport.IsActive.GetUpperBound(0)
            If MySupport.IsActive(i_STG) = True Then
                Return i_STG
            End If
        Next

        Return -1

    End Function

    Public Function Clone(ByRef ds As CountryLookup.ProjectModel) As DesignSection
        Dim clc = New DesignSection
        Copy_DesignSection(clc, True, True, True, True, True, True, True, True, True, True, False, True, True, ds)
        Return clc
    End Function

End Class

End Module
