Partial Module ShoringSupportModule

    Partial Public Class WalerSupportCalculations

        ''' <summary>Places the 3D ground anchors on what they start from (wall items, walers).</summary>
        Public Class GroundAnchorFactory

            ''' <summary>
            ''' Moves each anchor attached to a wall item (AttachToWallItemTag) in plan onto that
            ''' item's position; the anchor keeps its elevation, direction and lengths.
            ''' </summary>
            Public Shared Sub RepositionAnchorsAttachedToWallItems(ByRef Anchors As List(Of AnchorModule2.Anchor), ByRef WallPerimeters As List(Of WallModel.WallPerimeter), ByRef Project As CountryLookup.ProjectModel)
                For Each anchor As AnchorModule2.Anchor In Anchors
                    If anchor.AttachToWallItemTag = "" Then Continue For
                    For Each perimeter As WallModel.WallPerimeter In WallPerimeters
                        Dim found As Boolean = False
                        For Each segment In perimeter.SEGS
                            Dim segmentDx As DeepExLink.WallSegmentDx = segment.GetSegmentDx(Project)
                            If segmentDx Is Nothing Then Continue For
                            Dim item As DeepExLink.WallItemDx = segmentDx.GetItemByTag(anchor.AttachToWallItemTag)
                            If item Is Nothing Then Continue For
                            Dim p As DeepExLink.Vertex = segmentDx.TransformLocalCoordsToWorld(item.Transform.Position)
                            Dim dx As Double = p.x - anchor.X_START.X
                            Dim dy As Double = p.y - anchor.X_START.Y
                            anchor.X_START.X += dx : anchor.X_START.Y += dy
                            anchor.X_END.X += dx : anchor.X_END.Y += dy
                            found = True
                            Exit For
                        Next
                        If found Then Exit For
                    Next
                Next
            End Sub

            ''' <summary>
            ''' Puts the head of each anchor that starts at a waler at the waler's elevation; the end
            ''' point moves with it, so the inclination and lengths stay.
            ''' </summary>
            Public Shared Sub ResetAllElevations(ByRef Anchors As List(Of AnchorModule2.Anchor), ByRef Project As CountryLookup.ProjectModel)
                For Each anchor As AnchorModule2.Anchor In Anchors
                    If Not anchor.UseWale1() OrElse anchor.WS_Index1 >= Project.Walers.Count Then Continue For
                    Dim dz As Double = Project.Walers(anchor.WS_Index1).Elevation - anchor.X_START.Z
                    anchor.X_START.Z += dz
                    anchor.X_END.Z += dz
                Next
            End Sub

        End Class

    End Class

End Module
