' Writes one wall definition to an XmlWriter as a single SCH element tagged with the caller's ID.
' Scalar settings are written first as text through CStr. Node coordinates and reinforcement
' follow as numbered child groups. User points, piles, infill zones, blocks and galleries are then
' handed to list writers in other modules that share the same writer. Because the method opens SCH
' and closes it at the end, the writer must be positioned where a new element may start.
Partial Module WallStressCalculator

    Partial Public Class WallData


        'UnimaS

        'Scholi------------------------

        'UserPoints

        'Series Of Cmds for Quay


        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String)

            ' The ID attribute comes from the caller, so the caller must keep IDs distinct if
            ' several walls are written side by side.
            w.WriteStartElement("SCH")
            w.WriteAttributeString("ID", ID)

            w.WriteElementString("Name", Name)

            'Scholi----------
            w.WriteElementString("Type", CStr(Type))
            w.WriteElementString("B", CStr(BaseWidth))
            w.WriteElementString("H", CStr(WallHeight))

            w.WriteElementString("IboTR", CStr(BottomRightIndex))

            w.WriteElementString("iKey1", CStr(iKey1))
            w.WriteElementString("iKey2", CStr(iKey2))

            w.WriteElementString("iTopL", CStr(iTopL))
            w.WriteElementString("iTopR", CStr(iTopR))

            w.WriteElementString("Th", CStr(Th))

            w.WriteElementString("Tk", CStr(Tk))
            w.WriteElementString("Ts", CStr(Ts))
            w.WriteElementString("Tt", CStr(Tt))

            w.WriteElementString("TstemExtend", CStr(TstemExtend))

            w.WriteElementString("UseBackSlope", CStr(UseBackSlope))
            w.WriteElementString("UseFrontSlope", CStr(UseFrontSlope))

            w.WriteElementString("UseKey", CStr(UseKey))

            w.WriteElementString("Xh", CStr(Xh))

            w.WriteElementString("Xk", CStr(Xk))
            w.WriteElementString("Xs", CStr(Xs))
            w.WriteElementString("Xt", CStr(Xt))

            w.WriteElementString("Yk", CStr(Yk))
            w.WriteElementString("Ys", CStr(Ys))
            w.WriteElementString("UserHasKey", CStr(UserHasKey))

            SlabDesign.WriteRebarToXML(w, "REB_Shrink", REB_Shrink, "REB_Shrink")
            w.WriteElementString("REB_ShrinkAS", CStr(REB_ShrinkAS))

            w.WriteElementString("GeneralType", CStr(GeneralType))

            w.WriteElementString("Sact", CStr(Sact))
            w.WriteElementString("SpaceH", CStr(SpaceH))
            w.WriteElementString("Spass", CStr(Spass))
            w.WriteElementString("WidthH", CStr(WidthH))
            w.WriteElementString("AbutmentWidth", CStr(AbutmentWidth))

            w.WriteElementString("UseCap", CStr(UseCap))
            w.WriteElementString("h1_cap", CStr(h1_cap))
            w.WriteElementString("h2_cap", CStr(h2_cap))
            w.WriteElementString("L1_cap", CStr(L1_cap))
            w.WriteElementString("L2_cap", CStr(L2_cap))

            w.WriteElementString("CopeTop", CStr(CopeTop))
            w.WriteElementString("Hcope", CStr(Hcope))
            w.WriteElementString("AngleCope", CStr(AngleCope))

            Dim iLast As Integer
            ' iLast is the upper bound, not the length, so four nodes give 3 and a missing NodeX
            ' array gives -1. NodeY is read with the same indexes, so it must hold at least as
            ' many entries as NodeX.
            If NodeX IsNot Nothing Then iLast = NodeX.GetUpperBound(0) Else iLast = -1
            w.WriteStartElement("UserTPoints")
            w.WriteAttributeString("ID", CStr(iLast))
            ' Like the ID attribute above it, the count element holds the last index rather than
            ' the number of points.
            w.WriteElementString("UserTPoints_Count", CStr(iLast))
            If iLast >= 0 Then
                ' Each point becomes a UserTPoint_ element numbered by its index, with x and y
                ' children.
                For i = 0 To iLast
                    w.WriteStartElement("UserTPoint_") : w.WriteAttributeString("ID", CStr(i))
                    w.WriteElementString("x", CStr(NodeX(i))) : w.WriteElementString("y", CStr(NodeY(i)))
                    w.WriteEndElement()
                Next
            End If
            w.WriteEndElement()


            ' Here the last index comes from Count - 1, so a Nothing list and an empty list both
            ' give -1 and the loop is skipped.
            If Reinforcements IsNot Nothing Then iLast = Reinforcements.Count - 1 Else iLast = -1
            w.WriteStartElement("REB")
            w.WriteAttributeString("ID", CStr(iLast))

            ' An exception raised while writing rebar is caught and dropped, so the remaining wall
            ' elements are still written.
            Try
                ' The rebar group reuses the UserTPoints_Count element name for its own last
                ' index.
                w.WriteElementString("UserTPoints_Count", CStr(iLast))
                If iLast >= 0 Then
                    For i = 0 To iLast
                        w.WriteStartElement("REB_") : w.WriteAttributeString("ID", CStr(i))
                        ' Each entry is written by the SlabDesign rebar helper with the loop index
                        ' as its key. It is followed by cover, bar count, spacing, use flag and
                        ' steel area, each read for the same index.
                        SlabDesign.WriteRebarToXML(w, i, GetReinforcement(i), TextDecoder.Decode("", 58043))
                        w.WriteElementString("REB_C", CStr(GetReinforcementCover(i))) : w.WriteElementString("REB_N", CStr(GetReinforcementCount(i))) : w.WriteElementString("REB_S", CStr(GetReinforcementSpacing(i))) : w.WriteElementString("REB_Use", CStr(REB_Use(i))) : w.WriteElementString("REB_Ast", CStr(GetReinforcementArea(i)))
                        w.WriteEndElement()
                    Next
                End If
            Catch ex As Exception
            End Try
            w.WriteEndElement()
            '-----------


            w.WriteElementString("UseStem", CStr(UseStem))
            w.WriteElementString("UseToe", CStr(UseToe))
            w.WriteElementString("DrainBackFace", CStr(DrainBackFace))
            w.WriteElementString("UseHeel", CStr(UseHeel))
            ' UseDriveAtBackEdge is stored under the element name REB_S, so a reader must look it
            ' up by that tag.
            w.WriteElementString("REB_S", CStr(UseDriveAtBackEdge))


            w.WriteElementString("ConcSteelIndex", CStr(ConcSteelIndex))
            w.WriteElementString("ConcMatIndex", CStr(ConcMatIndex))

            'Welded -User points
            w.WriteElementString("useUserPTS", CStr(useUserPTS))
            ' User points go through the shared XmlStore list writer, with User and UserPT as the
            ' names it is given.
            XmlStore.WriteDpointListToXML(w, UserPT, "User", "UserPT")
            '---------------------

            w.WriteElementString("GeneralType", CStr(GeneralType))
            w.WriteElementString("PilesAreFixed", CStr(PilesAreFixed))
            ' Piles are written by the FootingPile list writer inside a Piles group, after the
            ' flag that says whether they are fixed.
            FootingModule.FootingPile.WriteXMLlist(w, FootingPiles, "Piles", "bg")

            'Dhmiourgoume mias anagikis seira cmds gia na phgainei meta sto Quay mas,
            'Diluadh toso pleon thelei o xrhsths na peiraksei sto Quay
            'Deviding it into 6 peaces,
            w.WriteElementString("Quay_Nx", CStr(Quay_Nx))
            w.WriteElementString("Quay_Ny", CStr(Quay_Ny))

            w.WriteElementString("Quay_TwallExternal", CStr(Quay_TwallExternal))
            w.WriteElementString("Quay_TwallInternal", CStr(Quay_TwallInternal))
            w.WriteElementString("Quay_Tceiling", CStr(Quay_Tceiling))
            w.WriteElementString("Quay_Tfloor", CStr(Quay_Tfloor))
            ' Infill zones are written by the FillZone list writer under the Infill name.
            FillZoneTools.FillZone.WriteXMLlist(w, InfillZones, "Infill")

            'SpaceyIndividuals
            SegmentGeometry.SegmentBlock.WriteXMLlist(w, Blocks, "Spacey_Cubes")
            ' The Gallery writer takes the group name before the list, which is the reverse of the
            ' other list writers here.
            Gallery.WriteXMLlist(w, "Galleries", Galleries)

            ' Closes the SCH element opened at the start, after every child group has been
            ' written.
            w.WriteEndElement()

        End Sub

    End Class

End Module
