Imports g3
Imports gx
Imports DeepEx
Imports System.Xml
Imports MathNet.Numerics.Integration

Partial Friend Module WallStressCalculator
    Partial Public Class WallData

        Public Sub ReadXML(ByRef p As XmlNode)
            For Each pp As XmlNode In p.ChildNodes
                Select Case pp.LocalName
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
                    Case cZONS.XML_t_REB_Shrink : SlabDesign.ReadRebarXML(pp, REB_Shrink)
                    Case cZONS.XML_t_REB_ShrinkAs : REB_ShrinkAS = pp.InnerText

                    Case cZONS.XML_t_Pass : GeneralType = pp.InnerText
                    Case cZONS.XML_t_Sact : Sact = pp.InnerText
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
                        NodeX = Nothing : NodeY = Nothing
                        Dim iCount As Integer = -1
                        Dim iC As Integer = -1
                        For Each ppp As XmlNode In pp.ChildNodes
                            Select Case ppp.LocalName
                                Case cZONS.XML_t_c_Count
                                    iCount = ppp.InnerText
                                    If iCount >= 0 Then
                                        ReDim NodeX(iCount)
                                        ReDim NodeY(iCount)
                                    End If
                                Case cZONS.XML_t_c_Point
                                    iC += 1
                                    For Each pppp As XmlNode In ppp.ChildNodes
                                        Select Case pppp.LocalName
                                            Case cZONS.XML_t_c_X : NodeX(iC) = pppp.InnerText
                                            Case cZONS.XML_t_c_Y : NodeY(iC) = pppp.InnerText
                                        End Select
                                    Next
                            End Select
                        Next
#End Region
#Region "Reinforcement"
                    Case cZONS.XML_t_e_List
                        Reinforcements = New List(Of SectionModule.RebarGroup)
                        Dim iCount As Integer = -1
                        Dim iC As Integer = -1
                        For Each ppp As XmlNode In pp.ChildNodes
                            Select Case ppp.LocalName
                                Case cZONS.XML_t_e_Count
                                    iCount = ppp.InnerText
                                    If iCount >= 0 Then
                                        ResizeReinforcementSet(iCount, True)
                                    End If
                                Case cZONS.XML_t_e_pasos
                                    iC += 1
                                    For Each pppp As XmlNode In ppp.ChildNodes
                                        Select Case pppp.LocalName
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
                    Case cZONS.XML_t_UseDriveAtBackEdge : UseDriveAtBackEdge = pp.InnerText
                    Case cZONS.XML_t_ConcSteelIndex : ConcSteelIndex = pp.InnerText
                    Case cZONS.XML_t_ConcMatIndex : ConcMatIndex = pp.InnerText

                        '//FIJACION OPTIMA DE PUNTOS
                    Case cZONS.XML_t_useUserPTS : useUserPTS = pp.InnerText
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

                    Case cZONS.XML_InputWorks : Gallery.ReadXMLlist(pp.ChildNodes, Galleries)

                End Select
            Next
        End Sub

    End Class
End Module
