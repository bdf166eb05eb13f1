Imports System.Numerics
Imports clipper2lib
Imports DeepExLink

Partial Module WallModel

    ''' <summary>
    ''' Provides Class for WallPerimeters
    ''' </summary>
    ''' <remarks></remarks>
    Public Partial Class WallPerimeter

        ''' <summary>
        ''' Reads wall perimeter from XML nodelist
        ''' </summary>
        ''' <param name="nodelist"></param>
        ''' <remarks></remarks>
        Public Sub ReadXML(ByRef nodelist As Xml.XmlNodeList, ByRef MODEL As CountryLookup.ProjectModel)


            For Each node As Xml.XmlNode In nodelist
                Select Case node.LocalName
                    Case "name"
                        Name = node.InnerText
                    Case "tag"
                        Tag = node.InnerText
                    Case "SEGS"
                        Dim mylist As Xml.XmlNodeList = node.ChildNodes
                        WallSegment.ReadXMLlist(mylist, SEGS, MODEL)
                    Case "DS_Index"
                        DS_Index = node.InnerText
                    Case "W_Index"
                        W_Index = node.InnerText
                    Case "UserActive"
                        UserActive = node.InnerText
                    Case "IsActive"
                        XmlStore.ReadBooleanArrayFromXML(node, IsActive)
                    Case "UsePerimeterOnly"
                        UsePerimeterOnly = node.InnerText
                    Case "PER_Index"
                        PER_Index = node.InnerText
                    Case "PerimeterTag"
                        PerimeterTag = node.InnerText
                    Case "CounterNextSegmentIndex"
                        CounterNextSegmentIndex = node.InnerText
                End Select
            Next

        End Sub

        ''' <summary>
        ''' retuns the index of the wall segamaace that matsches the provideds nodes
        ''' </summary>
        ''' <param name="N1"></param>
        ''' <param name="N2"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function ReturnWallSegIndexMatchingNodes(ByRef N1 As Integer, ByRef N2 As Integer) As Integer

            Dim index As Integer = -1

            For Each SEG As WallSegment In SEGS
                index = index + 1
                If (SEG.StartNodeId() = N1 Or SEG.StartNodeId() = N2) Then
                    If (SEG.EndNodeId() = N1 Or SEG.EndNodeId() = N2) Then
                        Return index
                    End If
                End If
            Next

            Return -1

        End Function

        ''' <summary>
        ''' Returns the first wall perimeter based on the provided tag
        ''' </summary>
        ''' <param name="PERS"></param>
        ''' <param name="Tag"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function ReturnFromTag(ByRef PERS As List(Of WallPerimeter), ByRef Tag As String) As WallPerimeter

            'checks
            If PERS Is Nothing Then Return Nothing
            If PERS.Count = 0 Then Return Nothing

            '1. loop
            For i As Integer = 0 To PERS.Count - 1
                If PERS(i).Tag = Tag Then Return PERS(i)
            Next

            'no perimeter found
            Return Nothing

        End Function

        ''' <summary>
        ''' adds the count+ 1 stage
        ''' </summary>
        ''' <param name="Count"></param>
        ''' <remarks></remarks>
        Public Shared Sub AddStage(ByRef Count As Integer, ByRef MYLIST As List(Of WallPerimeter))
            For Each item In MYLIST
                item.AddStage(Count)
            Next
        End Sub

        ''' <summary>
        ''' adds the count+ 1 stage
        ''' </summary>
        ''' <param name="Count"></param>
        ''' <remarks></remarks>
        Public Sub AddStage(ByRef Count As Integer)

            Dim currentUB = IsActive.GetUpperBound(0)

            ReDim Preserve IsActive(currentUB + 1)
            IsActive(currentUB + 1) = IsActive(currentUB)

            currentUB = IsActive.GetUpperBound(0)
            If (Count > currentUB) Then

                ReDim Preserve IsActive(Count)

                For i As Integer = currentUB + 1 To Count
                    IsActive(i) = IsActive(currentUB)
                Next

            ElseIf (Count < currentUB) Then
                ReDim Preserve IsActive(Count)
            End If

        End Sub

        ''' <summary>
        ''' deletes the count stage
        ''' </summary>
        ''' <param name="Count"></param>
        ''' <remarks></remarks>
        Public Shared Sub Deletetage(ByRef Count As Integer, ByRef MYLIST As List(Of WallPerimeter))

            For Each itm In MYLIST
                itm.DeleteStage(Count)
            Next

        End Sub

        Public Shared Sub InsertStage(ByRef InsertionIndex As Integer, ByRef StageCountAfterIsertion As Integer, ByRef MYLIST As List(Of WallPerimeter))
            For Each itm In MYLIST
                itm.InsertStage(InsertionIndex, StageCountAfterIsertion)
            Next
        End Sub

        ''' <summary>
        ''' deletes the count stage
        ''' </summary>
        ''' <param name="Count"></param>
        ''' <remarks></remarks>
        Public Sub DeleteStage(ByRef Count As Integer)

            If (Count <= IsActive.GetUpperBound(0)) Then
                GeometryHelpers.Array_RemoveItem(IsActive, Count)
            End If

            For Each seg In SEGS
                If seg.StageManager IsNot Nothing Then
                    seg.StageManager.DeleteStage(Count)
                End If
            Next

        End Sub

        Public Sub InsertStage(ByRef InsertionIndex As Integer, ByRef COUNT As Integer)

            Dim currentUB As Integer = IsActive.GetUpperBound(0)
            If (InsertionIndex <= currentUB) Then
                GeometryHelpers.Array_InsertPoint(IsActive, IsActive(InsertionIndex), InsertionIndex)
            End If

            currentUB = IsActive.GetUpperBound(0)
            If (COUNT > currentUB) Then

                ReDim Preserve IsActive(COUNT)

                For i As Integer = currentUB + 1 To COUNT
                    IsActive(i) = IsActive(currentUB)
                Next

            ElseIf (COUNT < currentUB) Then
                ReDim Preserve IsActive(COUNT)
            End If

            For Each seg In SEGS
                If seg.StageManager IsNot Nothing Then
                    seg.StageManager.InsertStage(InsertionIndex)
                End If
            Next

        End Sub

        ''' <summary>
        ''' retunrs the centroi dof the polygon corresponding to this wall perimeter
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function ReturnCenterNode(ByRef MODEL As CountryLookup.ProjectModel) As NodeTools.Node

            Dim myList As New List(Of NodeTools.Node)
            For i As Integer = 0 To SEGS.Count - 1
                myList.Add(SEGS(i).GetStartVertexDX(MODEL.Nodes, MODEL.Connectors))
            Next


            Dim CenterX As Double
            Dim CenterY As Double
            Call GeometryHelpers.Region_Area_Centroid(myList, CenterX, CenterY)
            Return New NodeTools.Node(False) With {.X = CenterX, .Y = CenterY}

        End Function

        ''' <summary>
        ''' returns the min X of the perimeter
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function FindMinX(ByRef MODEL As CountryLookup.ProjectModel) As Double

            Dim myList As New List(Of NodeTools.Node)
            For i As Integer = 0 To SEGS.Count - 1
                myList.Add(SEGS(i).GetStartVertexDX(MODEL.Nodes, MODEL.Connectors))
            Next

            Dim MinX As Double
            Dim MaxX As Double
            Dim MinY As Double
            Dim MaxY As Double

            Dim Cmin As Double
            Dim Cmax As Double

            Call NodeTools.Node.FindMaxMinXY(myList, MinX, MaxX, MinY, MaxY, Cmin, Cmax, True)
            Return MinX


        End Function

        ''' <summary>
        ''' returns the min and max elevations of the perimeter
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function ReturnMinMaxElevations(ByRef MODEL As CountryLookup.ProjectModel) As List(Of Double)


            '1. loop through the segments and find the min and max elevations
            Dim UB As Double = 1.0E+30
            Dim LB As Double = -UB

            For Each seg As WallSegment In SEGS
                Dim Z2 = seg.GetEndVertexNode3D(MODEL.Nodes, MODEL.Connectors).Z
                Dim Z1 = seg.GetStartVertexNode3D(MODEL.Nodes, MODEL.Connectors).Z
                UB = Math.Min(Math.Min(Z2, UB), Z1)
                LB = Math.Max(Math.Max(Z2, LB), Z1)
            Next

            Return New List(Of Double) From {UB, LB}

        End Function

        ''' <summary>
        ''' returns the list with the names of the wall perimeters, naming the unnamed ones
        ''' </summary>
        ''' <remarks></remarks>
        Public Shared Function ReturnNamesList(ByRef wALLPERIMETERS As List(Of WallPerimeter)) As List(Of String)

            'assign names
            Dim myList As New List(Of String)
            Dim myIndex = -1
            For Each item As WallPerimeter In wALLPERIMETERS

                myIndex = myIndex + 1

                If (item.Name = "") Then
                    item.Name = "Perimeter" & myIndex
                End If

                myList.Add(item.Name)

            Next

            Return myList


        End Function

    End Class

    ''' <summary>
    ''' Provides class for inclined segments. This is part of the Interface
    ''' </summary>
    ''' <remarks></remarks>
    Partial Public Class WallSegment

        Public Name As String
        Public Tag As String = "" '<----- must be mandatory


        ''' <summary>
        ''' Gets or SetS the starting node of the wall segment. this is a class used nooy for graphical  representation
        ''' the segment stiffness is given in the formulation based on the start and end nodes
        ''' </summary>
        ''' <remarks></remarks>
        Public StartPT As New Perimeters2.PerimeterPoint


        ''' <summary>
        ''' Gets or SetS the ending node of the wall segment. this is a class used nooy for graphical  representation
        ''' the segment stiffness is given in the formulation based on the start and end nodes
        ''' </summary>
        ''' <remarks></remarks>
        Public EndPT As New Perimeters2.PerimeterPoint

        ''' <summary>
        ''' GetS or SetS the starting length of the wall
        ''' </summary>
        ''' <remarks></remarks>
        Public Length1 As Double


        ''' <summary>
        ''' GetS or Sets the ending length of the wall
        ''' </summary>
        ''' <remarks></remarks>
        Public Length2 As Double


        ''' <summary>
        ''' Gets or Sets the toe type
        ''' 0= toe in , 1= toe out
        ''' </summary>
        ''' <remarks></remarks>
        Public ToeType As Integer

        ''' <summary>
        ''' Gets or Seta the UseCustom DS
        ''' </summary>
        ''' <remarks></remarks>
        Public UseCustomDS As Boolean


        ''' <summary>
        ''' gets or sets the Deep Section
        ''' </summary>
        ''' <remarks></remarks>
        Public DSindex As Integer

        ''' <summary>
        ''' Gest or Sets the wall index that is assigned for this wall
        ''' WallIndex =-1 if the wallIndex  IS NOT ASSIGNED
        ''' </summary>
        ''' <remarks></remarks>
        Public WallIndex As Integer

        ''' <summary>
        ''' Create the nsp earth  created by this wall
        ''' </summary>
        ''' <remarks></remarks>
        Public DetectionPath As PathDetection.PathShape

        ''' <summary>
        ''' gets or sets a boolean value indicating that this wall segment has individual elements
        ''' </summary>
        ''' <remarks></remarks>
        Public UseIndividualElements As Boolean

        ''' <summary>
        ''' gets or sets the walllink items,  with the actual bore nodes, pile properties etc
        ''' </summary>
        ''' <remarks></remarks>
        Public Items As New DeepExLink.WallSegmentDx

        ''' <summary>
        ''' Gets or sets the specific braciing lines at which we need to calculate the forces
        ''' </summary>
        ''' <remarks></remarks>
        Public BracingLines As New List(Of BracingModel.BracingLine)


        ''' <summary>
        ''' gets or sets the ARCH mode
        ''' 0= ARCH is not considered at all
        ''' 1= ARCH is calculated via the simple "percent at corner" approach
        ''' 2= arch is calculated via the simple "percent at center" approach
        ''' 3= arch is calculated via the simple "percent at corner" approach + percent at center. if none is chosen choose at corner. if both choosen the "percent at corner" has priority
        ''' 4= ARCH is calculated via the user A/H factor
        ''' </summary>
        ''' <remarks></remarks>
        Public ArchMode As Integer = 0

        Public Const ArchModeNone As Integer = 0
        Public Const ArchModeStart As Integer = 1
        Public Const AlignEnd As Integer = 2
        Public Const AlignNone As Integer = 3
        Public Const ArchModeCustom As Integer = 4

        ''' <summary>
        ''' Get or sets the flag indicating that percent arch is applied in the start of the wall
        ''' </summary>
        ''' <remarks></remarks>
        Public ConsiderArchOnStart As Boolean

        ''' <summary>
        ''' Get or sets the flag indicating that percent arch is applied in the end of the wall
        ''' </summary>
        ''' <remarks></remarks>
        Public ConsiderArchOnEnd As Boolean


        ''' <summary>
        ''' gets or sets the ARCH Percent value at corner
        ''' </summary>
        ''' <remarks></remarks>
        Public ArchPercentAtCorner As Double = 0.25

        ''' <summary>
        ''' gets or sets the arch percent value at center
        ''' </summary>
        ''' <remarks></remarks>
        Public ArchPercentAtCenter As Double = 0.25


        ''' <summary>
        ''' gets or sets the user input percent for A/H
        ''' </summary>
        ''' <remarks></remarks>
        Public ArchUser_aByH As Double = 0.25

        ''' <summary>
        ''' Gets a value indicating that wall segments that are allstred to a custom DS should use the worst nodal load emplyed to the dsn , dn and end node of the actual bore to apply it
        ''' AT THE HEAD , LINKED TO AN ACTUAL BORE
        ''' </summary>
        ''' <remarks></remarks>
        Public LinkedDSpassWorstLoad As Boolean = True

        ''' <summary>
        ''' GetD or SetS the property that indicates thre users desire that the wall preserved and is never allastred to the designend then
        ''' </summary>
        ''' <remarks></remarks>
        Public DoNotLinkToDesignSection As Boolean

        ''' <summary>
        ''' gets or SetS the Tag of the wall section
        ''' </summary>
        ''' <remarks></remarks>
        Public WallSectionTag As String = ""


        ''' <summary>
        ''' gets or sets the index of the wall  section
        ''' </summary>
        ''' <remarks></remarks>
        Public WallSectionIndex As Integer = 0


        ''' <summary>
        ''' Gets or Sets the option of re-alligning the wall nodes when user translates the  wall  to  wall perimeter
        ''' </summary>
        ''' <remarks></remarks>
        Public AllignWithNodes As Integer = 0
#Region "ALLIGNMENT OPTIONS"
        Public Const AlignNodesNone As Integer = 0
        Public Const AlignNodesStart As Integer = 1
        Public Const AlignNodesEnd As Integer = 2
#End Region


        ''' <summary>
        ''' GetS or Sets the stage manager for this element
        ''' </summary>
        ''' <remarks></remarks>
        Public StageManager As New StageActivation.ItemActiveStageManager

        ''' <summary>
        ''' Gets or SetS a value indicating that we should use the list of custom elevations for the staring  and end elevations
        ''' </summary>
        ''' <remarks></remarks>
        Public UseCustomElevationStart As Boolean

        ''' <summary>
        ''' gets or sets  the starting elevation
        ''' </summary>
        ''' <remarks></remarks>
        Public StartElevation As Double

        ''' <summary>
        ''' gets or sets the end elevation
        ''' </summary>
        ''' <remarks></remarks>
        Public EndElevation As Double


        ''' <summary>
        ''' Gets or Sets the boolean value used to overRide the internal interFace
        ''' </summary>
        ''' <remarks></remarks>
        Public OverrideInterface As Boolean = False

        ''' <summary>
        ''' Gets or sets the userInterface
        ''' </summary>
        ''' <remarks></remarks>
        Public UserInterface As Double = 0.6

        Public Const FemApproachNone As Integer = 0
        Public Const FemApproachSimple As Integer = 1
        Public Const FemApproachDetailed As Integer = 2
        Public Const FemApproachFull As Integer = 3

        ''' <summary>
        ''' Gets or Sets the connecitonstart condition
        ''' </summary>
        ''' <remarks></remarks>
        Public StartConnection As New Connection

        ''' <summary>
        ''' gets or sets thje connection end condition
        ''' </summary>
        ''' <remarks></remarks>
        Public EndConnection As New Connection


        ''' <summary>
        ''' Gets or Sets the list with the segment of the inclined wall which arr used to descrie its  geoemtry
        ''' for the straight slanted wall should be one only segment and for a broken one should be more than one
        ''' </summary>
        ''' <remarks></remarks>
        Public SEGS As New List(Of WallSegment2)


        ''' <summary>
        ''' Gets or sets a list with the locasl area loads
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public MyAreaLoads As New List(Of WallAreaLoadModule.WallAreaLoadItem)

        ''' <summary>
        ''' Gets or Sets the list with the Cuts
        ''' </summary>
        ''' <remarks></remarks>
        Public Cuts As New List(Of TunnelData.LiningSegment)


        ''' <summary>
        ''' gets or sets the finite element formulation  approach
        ''' </summary>
        ''' <remarks></remarks>
        Public FEM_MODEL_APPROACH As Integer = FemApproachStandard

        'these are set to public rather than protected , because of reading writing the datra
        Public Const FemApproachStandard As Integer = 0
        Public Const FemApproachAlternative As Integer = 1

        ''' <summary>
        ''' Gets or Sets a boolean value indicating that we do not use any lagging plates at all for a 2D finite element model
        ''' </summary>
        ''' <remarks></remarks>
        Public IgnoreLagging As Boolean = False

        ''' <summary>
        ''' default constructor
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New(ByVal segmentTag As String)
            Name = ""
            Tag = segmentTag
        End Sub

        Public Function StartNodeId() As Integer
            Return StartPT.NodeIndex
        End Function

        Public Function EndNodeId() As Integer
            Return EndPT.NodeIndex
        End Function

        Public Function IsVar1() As Boolean
            Return StartPT.IsVAR
        End Function

        Public Function IsVar2() As Boolean
            Return EndPT.IsVAR
        End Function

        ''' <summary>
        ''' returns the corresponding wall of DX
        ''' </summary>
        ''' <param name="MODEL"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetSegmentDx(ByRef MODEL As CountryLookup.ProjectModel) As WallSegmentDx
            Return MODEL.GetSegmentDxByTag(Tag)
        End Function

        ''' <summary>
        ''' gets the segment Dx item LIST
        ''' </summary>
        ''' <param name="MODEL"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetItemList(ByRef MODEL As CountryLookup.ProjectModel) As List(Of WallItemDx)
            Dim mysegment = GetSegmentDx(MODEL)
            If mysegment IsNot Nothing Then
                Return mysegment.GetItemList()
            End If
            Return New List(Of WallItemDx)
        End Function

        Public Function GetSegmentDxAsXMLstring(ByRef MODEL As CountryLookup.ProjectModel) As String
            Dim SegmentDx = GetSegmentDx(MODEL)
            If SegmentDx IsNot Nothing Then
                Return DeepExLink.Utilities.XML.ExportToSingleLineXmlString(SegmentDx)
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' updates the segment Dx from the provided XML string; if the segment is not found the string is cached
        ''' </summary>
        ''' <param name="XML"></param>
        ''' <remarks></remarks>
        Public Function UpdateSegmentDxFromXMLstring(ByVal XML As String, ByVal ArePropertiesChangedIgnored As Boolean, ByRef MODEL As CountryLookup.ProjectModel) As Boolean
            Dim mysegment = GetSegmentDx(MODEL)
            If mysegment IsNot Nothing Then
                Dim otherSegment = DeepExLink.Utilities.XML.ImportFromXMLString(Of WallSegmentDx)(XML)
                If otherSegment Is Nothing Then
                    Return False
                End If
                mysegment.UpdatePropertiesFrom(otherSegment, True, False, ArePropertiesChangedIgnored)
                Return True
            Else
                _cachedSaveString = XML
            End If
            Return False
        End Function

        '************************
        ' the following functions help us store possible non used data
        Private _cachedSaveString As String

        Public Function UpdateSegmentFromCachedString(ByVal targetSegment As WallSegmentDx, ByVal ArePropertiesChangedtempIgnored As Boolean) As Boolean
            If String.IsNullOrEmpty(_cachedSaveString) Then
                Return False
            End If
            Dim mysegment = DeepExLink.Utilities.XML.ImportFromXMLString(Of WallSegmentDx)(_cachedSaveString)
            If mysegment IsNot Nothing Then
                targetSegment.UpdatePropertiesFrom(mysegment, True, False, ArePropertiesChangedtempIgnored)
                _cachedSaveString = Nothing
                Return True
            End If
            Return False
        End Function
        Public Sub ResetCashedSaveString()
            _cachedSaveString = Nothing
        End Sub
        '***********************


        Public Function GetSegmentItemListAsXMLstring(ByRef MODEL As CountryLookup.ProjectModel) As String
            Dim mysegment = GetSegmentDx(MODEL)
            If mysegment IsNot Nothing Then
                Dim myList = mysegment.GetItemList()
                Return DeepExLink.Utilities.XML.ExportToSingleLineXmlString(myList)
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' returns the fixity type of the start connection
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function ConnectionStartFixityType() As Integer
            Return StartConnection.TYPE
        End Function

        ''' <summary>
        ''' returns the fixity type of the end connection
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function ConnectionEndFixityType() As Integer
            Return EndConnection.TYPE
        End Function


        Public Function GetActiveState(ByRef Id As Integer) As Boolean
            Return IsActive(Id)
        End Function

        ''' <summary>
        ''' retunrs the first Id of the first active stage
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetFirstActiveStage(ByRef MaxStage As Integer) As Integer
            For i = 0 To MaxStage
                If GetActiveState(i) Then
                    Return i
                End If
            Next

            Return -1
        End Function

        ''' <summary>
        ''' retuns the first Id of the first deactivated stage (only the intervall 0 to maxStage is condisered)
        ''' retuns -1 if all stages are activated
        ''' </summary>
        ''' <param name="MaxStage"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetFirstDeactivatedStage(ByRef MaxStage As Integer) As Integer

            '1. Get the first active stage
            Dim FirstActiveStage As Integer = GetFirstActiveStage(MaxStage)

            If FirstActiveStage < 0 Then Return -1

            For i As Integer = FirstActiveStage To MaxStage
                If GetActiveState(i) = False Then Return i
            Next

            Return -1

        End Function

        Public Function IsActive(ByRef Id As Integer) As Boolean
            Return StageManager.IsActive(Id)
        End Function

        ''' <summary>
        ''' pritns the class info
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function ToString(ByVal Sep As String, ByRef Version As Double, ByRef Model As CountryLookup.ProjectModel) As String


            Dim oStr As String
            oStr = oStr & Name & Sep
            oStr = oStr & Length1 & Sep
            oStr = oStr & Length2 & Sep
            oStr = oStr & StartNodeId() & Sep
            oStr = oStr & EndNodeId() & Sep
            oStr = oStr & ToeType & Sep

            If Version >= 17.781 Then
                oStr = oStr & UseCustomDS & Sep
                oStr = oStr & WallIndex & Sep
                oStr = oStr & DSindex & Sep
            End If

            If Version >= 18.181 Then
                oStr = oStr & Tag & Sep
            End If


            'braginglines
            If Version >= 19.66 Then
                Dim UBORACING = BracingLines.Count - 1
                oStr = oStr & UBORACING & Sep


                If UBORACING >= 0 Then
                    For r As Integer = 0 To UBORACING
                        oStr = oStr & BracingLines.Item(r).ToString(Sep, Version)
                    Next
                End If

            End If

            'ver 19.79
            If (Version >= 19.79) Then
                oStr = oStr & ArchMode & Sep
                oStr = oStr & ConsiderArchOnStart & Sep
                oStr = oStr & ArchPercentAtCenter & Sep
                oStr = oStr & ArchPercentAtCorner & Sep
                oStr = oStr & ArchUser_aByH & Sep
                oStr = oStr & ConsiderArchOnEnd & Sep
            End If
            'ver 19.79 end

            'ver 2.64.101
            If (Version >= 2.64101) Then
                oStr &= "<" & "ItemList" & ">"
                oStr &= GetSegmentDxAsXMLstring(Model)
                oStr &= "</" & "ItemList" & ">"
            End If

            Return oStr

        End Function


    End Class


End Module
