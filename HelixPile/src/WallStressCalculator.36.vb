' Restores a WallData instance from a list of XML nodes by matching each node's local name against
' a fixed set of tags and writing the converted inner text into the matching field. Scalar values
' go through CInt, CDbl or CBool, and tags that match no case are skipped. The "x" and "REB"
' sections are read by hand: a "C" count node sizes the storage, then each "UserPt" child fills
' the next slot in document order. Other nested collections and rebar entries are handed to the
' ReadXMLlist, ReadRebarXML and ReadDpointListFromXML helpers of their own types.
Partial Module WallStressCalculator
    Partial Public Class WallData
        ''' <summary>
        ''' Each node is examined once, in order, so a tag that appears twice leaves the last value
        ''' in place. Text that the conversion functions cannot parse raises an exception, and CDbl
        ''' and CBool follow the current culture's number format.
        ''' </summary>
        Public Sub ReadXML(ByRef xn As Xml.XmlNodeList)

            For Each x As Xml.XmlNode In xn
                Select Case x.LocalName
                    Case "Name" : Name = x.InnerText
                    Case "Type" : Type = CInt(x.InnerText)
                    ' Several tags differ from the fields they fill ("B", "H", "IboTR"), so
                    ' renaming a field must not change the tag text, or saved files stop loading
                    ' into it.
                    Case "B" : BaseWidth = CDbl(x.InnerText)
                    Case "H" : WallHeight = CDbl(x.InnerText)
                    Case "IboTR" : BottomRightIndex = CInt(x.InnerText)
                    Case "iKey1" : iKey1 = CInt(x.InnerText)
                    Case "iKey2" : iKey2 = CInt(x.InnerText)
                    Case "iTopL" : iTopL = CInt(x.InnerText)
                    Case "iTopR" : iTopR = CInt(x.InnerText)
                    Case "Th" : Th = CDbl(x.InnerText)
                    Case "Tk" : Tk = CDbl(x.InnerText)
                    Case "Ts" : Ts = CDbl(x.InnerText)
                    Case "Tt" : Tt = CDbl(x.InnerText)
                    Case "TstemExtend" : TstemExtend = CDbl(x.InnerText)
                    Case "UseBackSlope" : UseBackSlope = CBool(x.InnerText)
                    Case "UseFrontSlope" : UseFrontSlope = CBool(x.InnerText)
                    Case "UseKey" : UseKey = CBool(x.InnerText)
                    Case "Xh" : Xh = CDbl(x.InnerText)
                    Case "Xk" : Xk = CDbl(x.InnerText)
                    Case "Xs" : Xs = CDbl(x.InnerText)
                    Case "Xt" : Xt = CDbl(x.InnerText)
                    Case "Yk" : Yk = CDbl(x.InnerText)
                    Case "Ys" : Ys = CDbl(x.InnerText)
                    ' The whole node is passed rather than its inner text, because the rebar
                    ' reader parses its own children into REB_Shrink.
                    Case "REB_Shrink" : SlabDesign.ReadRebarXML(x, REB_Shrink)
                    Case "REB_ShrinkAS" : REB_ShrinkAS = CDbl(x.InnerText)
                    Case "GeneralType" : GeneralType = CInt(x.InnerText)
                    Case "Sact" : Sact = CDbl(x.InnerText)
                    Case "SpaceH" : SpaceH = CDbl(x.InnerText)
                    Case "Spass" : Spass = CDbl(x.InnerText)
                    Case "WidthH" : WidthH = CDbl(x.InnerText)
                    Case "AbutmentWidth" : AbutmentWidth = CDbl(x.InnerText)


                    Case "UseCap" : UseCap = CBool(x.InnerText)
                    Case "h1_cap" : h1_cap = CDbl(x.InnerText)
                    Case "h2_cap" : h2_cap = CDbl(x.InnerText)
                    Case "L1_cap" : L1_cap = CDbl(x.InnerText)
                    Case "L2_cap" : L2_cap = CDbl(x.InnerText)

                    Case "CopeTop" : CopeTop = CBool(x.InnerText)
                    Case "Hcope" : Hcope = CDbl(x.InnerText)
                    Case "AngleCope" : AngleCope = CDbl(x.InnerText)

                    Case "x"
                        ' i counts the UserPt entries seen so far and starts at -1 so the first
                        ' entry lands in slot 0.
                        Dim i As Integer = -1
                        For Each la As Xml.XmlNode In x.ChildNodes
                            Select Case la.LocalName
                                Case "C"
                                    Dim n As Integer = CInt(la.InnerText)
                                    If n >= 0 Then
                                        ' ReDim without Preserve discards any earlier points, and
                                        ' a count of n gives indices 0 to n. For example, C = 3
                                        ' allows four UserPt entries; a fifth would index slot 4
                                        ' and fail. A negative count leaves the arrays as they
                                        ' were.
                                        ReDim NodeX(n)
                                        ReDim NodeY(n)
                                    End If
                                ' This relies on the "C" node coming before the points, since the
                                ' arrays must already have room for slot i.
                                Case "UserPt"
                                    i += 1
                                    For Each laa As Xml.XmlNode In la.ChildNodes
                                        Select Case laa.LocalName
                                            Case "x" : NodeX(i) = CDbl(laa.InnerText)
                                            ' A point missing its "x" or "y" child keeps whatever
                                            ' value the slot already held.
                                            Case "y" : NodeY(i) = CDbl(laa.InnerText)
                                        End Select
                                    Next
                            End Select
                        Next


                    Case "REB"
                        Dim i As Integer = -1
                        For Each la As Xml.XmlNode In x.ChildNodes
                            Select Case la.LocalName
                                Case "C"
                                    Dim n As Integer = CInt(la.InnerText)
                                    ' The list is replaced on every "C" node, so reinforcement
                                    ' groups read earlier are dropped even when the count is
                                    ' negative and no resize follows.
                                    Reinforcements = New List(Of SectionModule.RebarGroup)
                                    If n >= 0 Then
                                        ResizeReinforcementSet(n, True)
                                    End If
                                Case "UserPt"
                                    ' Reinforcements(i) below needs the resize step to have filled
                                    ' at least i + 1 entries, so the "C" node must precede the
                                    ' points here as well.
                                    i += 1
                                    For Each laa As Xml.XmlNode In la.ChildNodes
                                        Select Case laa.LocalName
                                            ' A child with an empty local name is treated as the
                                            ' rebar definition and parsed into the object returned
                                            ' by GetReinforcement for the current slot.
                                            Case ""
                                                Dim rebar As SlabDesign.Rebar = GetReinforcement(i)
                                                SlabDesign.ReadRebarXML(laa, rebar)
                                            Case "C" : Reinforcements(i).CentreCoord = CDbl(laa.InnerText)
                                            Case "N" : Reinforcements(i).Position2 = CDbl(laa.InnerText)
                                            Case "Space" : Reinforcements(i).Space = CDbl(laa.InnerText)
                                            Case "Use" : Reinforcements(i).Use = CBool(laa.InnerText)
                                            Case "Ast" : Reinforcements(i).SteelArea = CDbl(laa.InnerText)
                                        End Select
                                    Next
                            End Select
                        Next

                    Case "UseStem" : UseStem = CBool(x.InnerText)
                    Case "UseToe" : UseToe = CBool(x.InnerText)

                    Case "DrainBackFace" : DrainBackFace = CBool(x.InnerText)
                    Case "UseHeel" : UseHeel = CBool(x.InnerText)
                    Case "UseDriveAtBackEdge" : UseDriveAtBackEdge = CBool(x.InnerText)
                    Case "ConcSteelIndex" : ConcSteelIndex = CInt(x.InnerText)
                    Case "ConcMatIndex" : ConcMatIndex = CInt(x.InnerText)

                    Case "useUserPTS" : useUserPTS = CBool(x.InnerText)
                    ' The node itself is handed to the point-list reader, which fills UserPt from
                    ' its children.
                    Case "UserPT" : XmlStore.ReadDpointListFromXML(x, UserPT)
                    Case "PilesAreFixed" : PilesAreFixed = CBool(x.InnerText)
                    Case "FootingPile" : FootingModule.FootingPile.ReadXMLlist(x, FootingPiles)

                    Case "Quay_Nx" : Quay_Nx = CInt(x.InnerText)
                    Case "Quay_Ny" : Quay_Ny = CInt(x.InnerText)
                    Case "Quay_TwallExternal" : Quay_TwallExternal = CDbl(x.InnerText)
                    Case "Quay_TwallInternal" : Quay_TwallInternal = CDbl(x.InnerText)
                    Case "Quay_Tceiling" : Quay_Tceiling = CDbl(x.InnerText)
                    Case "Quay_Tfloor" : Quay_Tfloor = CDbl(x.InnerText)

                    Case "InfillZones" : FillZoneTools.FillZone.ReadXMLlist(x, InfillZones)
                    Case "Blocks" : SegmentGeometry.SegmentBlock.ReadXMLlist(x, Blocks)
                    ' Unlike the other list readers, Gallery.ReadXMLlist receives the child node
                    ' list rather than the parent node.
                    Case "Galleries" : Gallery.ReadXMLlist(x.ChildNodes, Galleries)

                End Select
            Next

        End Sub

    End Class
End Module
