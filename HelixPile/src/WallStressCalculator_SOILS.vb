' Rebuilds a wall's stored state from XML. ReadXML walks the direct children of one node and
' matches each element's local name against the cZONS constants. It either assigns the element
' text to the matching field or hands the element to another reader for nested data: rebar,
' points, piles, infill zones, blocks and galleries. The two indexed lists, geometry nodes and
' reinforcement groups, are rebuilt from a count element that sizes storage, then numbered entries
' filled in document order. Elements whose names match no constant are skipped.
Imports g3
Imports gx
Imports DeepEx
Imports System.Xml
Imports MathNet.Numerics.Integration

Partial Friend Module WallStressCalculator
    Partial Public Class WallData

        ''' <summary>
        ''' ReadXML reads only the direct children of p. A scalar element that appears twice leaves
        ''' the later value, and a field with no element keeps whatever value the object already
        ''' had. Names are compared exactly and case-sensitively by Select Case under the default
        ''' binary compare, and a name with no Case is ignored.
        ''' </summary>
        Public Sub ReadXML(ByRef p As XmlNode)
            For Each pp As XmlNode In p.ChildNodes
                Select Case pp.LocalName
                    ' Where the target field is not a String, the element text goes through Visual
                    ' Basic's implicit conversion. Text that can't be parsed into the field's type
                    ' throws InvalidCastException and ends the read partway through.
                    Case cZONS.XML_t_name : Name = pp.InnerText
                    Case cZONS.XML_t_type : Type = pp.InnerText
                    Case cZONS.XML_t_B : BaseWidth = pp.InnerText
                    Case cZONS.XML_t_H : WallHeight = pp.InnerText

                    Case cZONS.XML_t_IboTR : BottomRightIndex = pp.InnerText
                    Case cZONS.XML_t_iKey1 : iKey1 = pp.InnerText
                    Case cZONS.XML_t_iKey2 : iKey2 = pp.InnerText
                    Case cZONS.XML_t_iTopL : iTopL = pp.InnerText
                    Case cZONS.XML_t_iTopR : iTopR = pp.InnerText
                    Case cZONS.XML_t_Th : Th = pp.InnerText
                    Case cZONS.XML_t_Tk : Tk = pp.InnerText
                    Case cZONS.XML_t_Ts : Ts = pp.InnerText
                    Case cZONS.XML_t_TstemExtend : TstemExtend = pp.InnerText
                    Case cZONS.XML_t_Tt : Tt = pp.InnerText
                    Case cZONS.XML_t_UseBackSlope : UseBackSlope = pp.InnerText
                    Case cZONS.XML_t_UseFrontSlope : UseFrontSlope = pp.InnerText
                    Case cZONS.XML_t_UseKey : UseKey = pp.InnerText
                    Case cZONS.XML_t_Xh : Xh = pp.InnerText
                    Case cZONS.XML_t_Xk : Xk = pp.InnerText
                    Case cZONS.XML_t_Xs : Xs = pp.InnerText
                    Case cZONS.XML_t_Xt : Xt = pp.InnerText
                    Case cZONS.XML_t_Yk : Yk = pp.InnerText
                    Case cZONS.XML_t_Ys : Ys = pp.InnerText
                    ' The shrinkage rebar is a nested element, so it is handed whole to
                    ' SlabDesign.ReadRebarXML along with the REB_Shrink field instead of being
                    ' read from InnerText.
                    Case cZONS.XML_t_REB_Shrink : SlabDesign.ReadRebarXML(pp, REB_Shrink)
                    Case cZONS.XML_t_REB_ShrinkAs : REB_ShrinkAS = pp.InnerText

                    Case cZONS.XML_t_Pass : GeneralType = pp.InnerText
                    Case cZONS.XML_t_Sact : Sact = pp.InnerText
                    ' Element name and field match here even though the constant names do not:
                    ' XML_t_Spass holds "SpaceH" and XML_t_Tcover holds "Spass".
                    Case cZONS.XML_t_Spass : SpaceH = pp.InnerText
                    Case cZONS.XML_t_Tcover : Spass = pp.InnerText
                    Case cZONS.XML_t_Width : WidthH = pp.InnerText
                    Case cZONS.XML_t_ZE_Length : AbutmentWidth = pp.InnerText

                    Case cZONS.XML_t_UseCover : UseCap = pp.InnerText
                    Case cZONS.XML_t_h1Cover : h1_cap = pp.InnerText
                    Case cZONS.XML_t_h2Cover : h2_cap = pp.InnerText
                    Case cZONS.XML_t_L1Cover : L1_cap = pp.InnerText
                    Case cZONS.XML_t_L2Cover : L2_cap = pp.InnerText

                    Case cZONS.XML_t_Covercope : CopeTop = pp.InnerText
                    Case cZONS.XML_t_Hcope : Hcope = pp.InnerText
                    Case cZONS.XML_t_AngleCope : AngleCope = pp.InnerText
                    Case cZONS.XML_t_UserHasKey : UserHasKey = pp.InnerText
#Region "Node"
                        '//GEOMETRY NODES
                    Case cZONS.XML_t_c_List
                        ' Clearing both arrays first means a second UserTPoints element starts
                        ' over rather than merging with the first one.
                        NodeX = Nothing : NodeY = Nothing
                        ' iC starts at -1 so the first point element, after its increment, writes
                        ' index 0.
                        Dim iCount As Integer = -1
                        Dim iC As Integer = -1
                        For Each ppp As XmlNode In pp.ChildNodes
                            Select Case ppp.LocalName
                                Case cZONS.XML_t_c_Count
                                    iCount = ppp.InnerText
                                    ' ReDim with upper bound iCount gives iCount + 1 slots, so a
                                    ' count of 3 gives indices 0 to 3. The count element must come
                                    ' before the points, since the arrays are only sized here, and
                                    ' at most iCount + 1 points fit.
                                    If iCount >= 0 Then
                                        ReDim NodeX(iCount)
                                        ReDim NodeY(iCount)
                                    End If
                                Case cZONS.XML_t_c_Point
                                    ' Points are numbered by their order in the document, not by
                                    ' any value inside them.
                                    iC += 1
                                    For Each pppp As XmlNode In ppp.ChildNodes
                                        Select Case pppp.LocalName
                                            ' A point element missing its x or y child leaves that
                                            ' slot at the array's default value.
                                            Case cZONS.XML_t_c_X : NodeX(iC) = pppp.InnerText
                                            Case cZONS.XML_t_c_Y : NodeY(iC) = pppp.InnerText
                                        End Select
                                    Next
                            End Select
                        Next
#End Region
#Region "Reinforcement"
                    Case cZONS.XML_t_e_List
                        ' The list is replaced, so reinforcement left from any earlier read is
                        ' dropped.
                        Reinforcements = New List(Of SectionModule.RebarGroup)
                        Dim iCount As Integer = -1
                        Dim iC As Integer = -1
                        For Each ppp As XmlNode In pp.ChildNodes
                            Select Case ppp.LocalName
                                Case cZONS.XML_t_e_Count
                                    iCount = ppp.InnerText
                                    If iCount >= 0 Then
                                        ' The count must arrive before the first REB_ entry, since
                                        ' the entries below index into the list by position and
                                        ' the list starts empty.
                                        ResizeReinforcementSet(iCount, True)
                                    End If
                                Case cZONS.XML_t_e_pasos
                                    ' Same numbering as the point list: the n-th REB_ element
                                    ' fills index n - 1.
                                    iC += 1
                                    For Each pppp As XmlNode In ppp.ChildNodes
                                        Select Case pppp.LocalName
                                            ' The nested rebar is read through
                                            ' GetReinforcement(iC). The other members are assigned
                                            ' directly on Reinforcements(iC), which throws
                                            ' ArgumentOutOfRangeException if the list has no entry
                                            ' at that index yet.
                                            Case cZONS.XML_t_e_Rebar : SlabDesign.ReadRebarXML(pppp, GetReinforcement(iC))
                                            Case cZONS.XML_t_e_C : Reinforcements(iC).CentreCoord = pppp.InnerText
                                            Case cZONS.XML_t_e_N : Reinforcements(iC).Position2 = pppp.InnerText
                                            Case cZONS.XML_t_e_Space : Reinforcements(iC).Space = pppp.InnerText
                                            Case cZONS.XML_t_e_Use : Reinforcements(iC).Use = pppp.InnerText
                                            Case cZONS.XML_t_e_Ast : Reinforcements(iC).SteelArea = pppp.InnerText
                                        End Select
                                    Next
                            End Select
                        Next
#End Region
                    Case cZONS.XML_t_UseStem : UseStem = pp.InnerText
                    Case cZONS.XML_t_UseToe : UseToe = pp.InnerText
                    Case cZONS.XML_t_DrainBackFace : DrainBackFace = pp.InnerText
                    Case cZONS.XML_t_UseHeel : UseHeel = pp.InnerText
                    ' Its element name "REB_S" equals XML_t_e_Space. That constant is only tested
                    ' among the children of a REB_ element, so at this level the name always maps
                    ' to UseDriveAtBackEdge.
                    Case cZONS.XML_t_UseDriveAtBackEdge : UseDriveAtBackEdge = pp.InnerText
                    Case cZONS.XML_t_ConcSteelIndex : ConcSteelIndex = pp.InnerText
                    Case cZONS.XML_t_ConcMatIndex : ConcMatIndex = pp.InnerText

                        '//FIJACION OPTIMA DE PUNTOS
                    Case cZONS.XML_t_useUserPTS : useUserPTS = pp.InnerText
                    ' Nested collections such as user points, piles, infill zones and blocks are
                    ' passed to their own readers along with the target collection to fill.
                    Case cZONS.XML_t_UserPTList : XmlStore.ReadDpointListFromXML(pp, UserPT)
                    Case cZONS.XML_t_PilesAreFixed : PilesAreFixed = pp.InnerText
                    Case cZONS.XML_t_pilelist : FootingModule.FootingPile.ReadXMLlist(pp, FootingPiles)

                    Case cZONS.XML_t_mlNXwall : Quay_Nx = pp.InnerText
                    Case cZONS.XML_t_mlNYwall : Quay_Ny = pp.InnerText
                    Case cZONS.XML_t_mlTexterno : Quay_TwallExternal = pp.InnerText
                    Case cZONS.XML_t_mlTinterno : Quay_TwallInternal = pp.InnerText
                    Case cZONS.XML_t_mlThorm : Quay_Tceiling = pp.InnerText
                    Case cZONS.XML_t_mlTfloor : Quay_Tfloor = pp.InnerText

                    Case cZONS.XML_t_InfillZones : FillZoneTools.FillZone.ReadXMLlist(pp, InfillZones)
                    Case cZONS.XML_t_RE_Blocks : SegmentGeometry.SegmentBlock.ReadXMLlist(pp, Blocks)

                    ' Unlike the other list readers, the gallery reader receives the element's
                    ' child node list rather than the element itself.
                    Case cZONS.XML_InputWorks : Gallery.ReadXMLlist(pp.ChildNodes, Galleries)

                End Select
            Next
        End Sub

    End Class

    ''' <summary>
    ''' The element names ReadXML(XmlNode) looks for: each is the name WallData.WriteToXML writes the
    ''' same field under (a rebar of the list is written under a hidden name, read here the same way).
    ''' </summary>
    Friend NotInheritable Class cZONS
        ''' <summary>
        ''' Each value must match the element name exactly, including case, because ReadXML compares
        ''' it with LocalName and ignores anything that differs.
        ''' </summary>
        Public Const XML_t_name As String = "Name"
        Public Const XML_t_type As String = "Type"
        Public Const XML_t_B As String = "B"
        Public Const XML_t_H As String = "H"
        Public Const XML_t_IboTR As String = "IboTR"
        Public Const XML_t_iKey1 As String = "iKey1"
        Public Const XML_t_iKey2 As String = "iKey2"
        Public Const XML_t_iTopL As String = "iTopL"
        Public Const XML_t_iTopR As String = "iTopR"
        Public Const XML_t_Th As String = "Th"
        Public Const XML_t_Tk As String = "Tk"
        Public Const XML_t_Ts As String = "Ts"
        Public Const XML_t_TstemExtend As String = "TstemExtend"
        Public Const XML_t_Tt As String = "Tt"
        Public Const XML_t_UseBackSlope As String = "UseBackSlope"
        Public Const XML_t_UseFrontSlope As String = "UseFrontSlope"
        Public Const XML_t_UseKey As String = "UseKey"
        Public Const XML_t_Xh As String = "Xh"
        Public Const XML_t_Xk As String = "Xk"
        Public Const XML_t_Xs As String = "Xs"
        Public Const XML_t_Xt As String = "Xt"
        Public Const XML_t_Yk As String = "Yk"
        Public Const XML_t_Ys As String = "Ys"
        Public Const XML_t_REB_Shrink As String = "REB_Shrink"
        Public Const XML_t_REB_ShrinkAs As String = "REB_ShrinkAS"
        Public Const XML_t_Pass As String = "GeneralType"
        Public Const XML_t_Sact As String = "Sact"
        Public Const XML_t_Spass As String = "SpaceH"
        Public Const XML_t_Tcover As String = "Spass"
        Public Const XML_t_Width As String = "WidthH"
        Public Const XML_t_ZE_Length As String = "AbutmentWidth"
        Public Const XML_t_UseCover As String = "UseCap"
        Public Const XML_t_h1Cover As String = "h1_cap"
        Public Const XML_t_h2Cover As String = "h2_cap"
        Public Const XML_t_L1Cover As String = "L1_cap"
        Public Const XML_t_L2Cover As String = "L2_cap"
        Public Const XML_t_Covercope As String = "CopeTop"
        Public Const XML_t_Hcope As String = "Hcope"
        Public Const XML_t_AngleCope As String = "AngleCope"
        Public Const XML_t_UserHasKey As String = "UserHasKey"
        ''' <summary>
        ''' Every point entry carries the same fixed name UserTPoint_ with no index in it. Its
        ''' position among siblings alone decides the slot it fills.
        ''' </summary>
        Public Const XML_t_c_List As String = "UserTPoints"
        Public Const XML_t_c_Count As String = "UserTPoints_Count"
        Public Const XML_t_c_Point As String = "UserTPoint_"
        Public Const XML_t_c_X As String = "x"
        Public Const XML_t_c_Y As String = "y"
        Public Const XML_t_e_List As String = "REB"
        ''' <summary>
        ''' Same text as XML_t_c_Count. The two never compete because each is tested only among the
        ''' children of its own list element.
        ''' </summary>
        Public Const XML_t_e_Count As String = "UserTPoints_Count"
        Public Const XML_t_e_pasos As String = "REB_"
        Public Const XML_t_e_C As String = "REB_C"
        Public Const XML_t_e_N As String = "REB_N"
        Public Const XML_t_e_Space As String = "REB_S"
        Public Const XML_t_e_Use As String = "REB_Use"
        Public Const XML_t_e_Ast As String = "REB_Ast"
        Public Const XML_t_UseStem As String = "UseStem"
        Public Const XML_t_UseToe As String = "UseToe"
        Public Const XML_t_DrainBackFace As String = "DrainBackFace"
        Public Const XML_t_UseHeel As String = "UseHeel"
        Public Const XML_t_UseDriveAtBackEdge As String = "REB_S"
        Public Const XML_t_ConcSteelIndex As String = "ConcSteelIndex"
        Public Const XML_t_ConcMatIndex As String = "ConcMatIndex"
        Public Const XML_t_useUserPTS As String = "useUserPTS"
        Public Const XML_t_UserPTList As String = "User"
        Public Const XML_t_PilesAreFixed As String = "PilesAreFixed"
        Public Const XML_t_pilelist As String = "FootingPileList"
        Public Const XML_t_mlNXwall As String = "Quay_Nx"
        Public Const XML_t_mlNYwall As String = "Quay_Ny"
        Public Const XML_t_mlTexterno As String = "Quay_TwallExternal"
        Public Const XML_t_mlTinterno As String = "Quay_TwallInternal"
        Public Const XML_t_mlThorm As String = "Quay_Tceiling"
        Public Const XML_t_mlTfloor As String = "Quay_Tfloor"
        Public Const XML_t_InfillZones As String = "Infill"
        Public Const XML_t_RE_Blocks As String = "Spacey_Cubes"
        ''' <summary>
        ''' Declared Shared ReadOnly rather than Const because its value comes from a run-time call,
        ''' which a Const can't hold. It is set once when the class's shared members are first
        ''' initialised.
        ''' </summary>
        Public Shared ReadOnly XML_t_e_Rebar As String = TextDecoder.Decode("", 58043)
        Public Const XML_InputWorks As String = "Galleries"
    End Class
End Module
