' Finds which tieback anchors in a project model have overlapping installation cones, and reports
' them. Each anchor's first and last nodes define an axis, and a tolerance is derived from its
' length, install tolerance and slot data; DeepEx2's cone test then decides whether two anchors
' overlap. SetInterectionLists rebuilds every anchor's IntersectedAnchorTAGS list. It must run
' before NumberOfIntersectingAnchors or GeneratenTableReport, which read those lists without
' creating them. The report turns the lists into a two-column string table of anchor names.
Imports DeepEx2

Public Module MOD_Anchor3Dintersectors

    Public Class Anchor3Dintesector
        Private Shared ReadOnly dk As New HiddenStringTable("dk")


        Friend Shared Function AnchorsInteresect(ByRef ANCHOR_1 As AnchorModule2.Anchor, ByRef ANCHOR_2 As AnchorModule2.Anchor, ByRef M1 As CountryLookup.ProjectModel) As Boolean

            ' Only the first and last returned nodes are used, so any intermediate nodes have no
            ' effect on the test.
            Dim STUDY1 As List(Of NodeTools.Node) = ANCHOR_1.GetStartEndNodes(M1.DesignSections, M1.Nodes, 0, M1.Walers, M1.WallPerimeters, False, M1)
            Dim STUDY2 As List(Of NodeTools.Node) = ANCHOR_2.GetStartEndNodes(M1.DesignSections, M1.Nodes, 0, M1.Walers, M1.WallPerimeters, False, M1)

            Dim t1start As DeepExLink.Vertex = New DeepExLink.Vertex(STUDY1(0).X, STUDY1(0).Y, STUDY1(0).Z)
            Dim i As Integer = STUDY1.Count - 1
            Dim t1end As DeepExLink.Vertex = New DeepExLink.Vertex(STUDY1(i).X, STUDY1(i).Y, STUDY1(i).Z)
            ' Tolerance is InstallTolerance percent of the axis length plus 10*Dfix*Span from the
            ' anchor's slot; e.g. length 20 with InstallTolerance 5 gives 1, and Dfix 0.01 with
            ' Span 2 adds 0.2, for 1.2.
            Dim Tolerance1 As Double = (GeometryHelpers.Node_Distance(t1start, t1end) * (ANCHOR_1.InstallTolerance) / 100) + (10 * M1.Slots(ANCHOR_1.TB_Index).Dfix * M1.GeneralInfo.Span)

            Dim t2start As DeepExLink.Vertex = New DeepExLink.Vertex(STUDY2(0).X, STUDY2(0).Y, STUDY2(0).Z)
            i = STUDY2.Count - 1
            Dim t2end As DeepExLink.Vertex = New DeepExLink.Vertex(STUDY2(i).X, STUDY2(i).Y, STUDY2(i).Z)
            Dim Tolerance2 As Double = (GeometryHelpers.Node_Distance(t2start, t2end) * (ANCHOR_2.InstallTolerance) / 100) + (10 * M1.Slots(ANCHOR_2.TB_Index).Dfix * M1.GeneralInfo.Span)
            ' A failing cone test counts as no intersection, so one bad geometry does not abort
            ' the whole scan.
            Try
                Return DeepEx2.TiebackIntersectionTest.ConesIntersect(t1start, t1end, Tolerance1, t2start, t2end, Tolerance2)
            Catch ex As Exception

                Return False
            End Try

        End Function
        Friend Shared Function SetInterectionLists(ByRef M1 As CountryLookup.ProjectModel) As Integer

            If M1.Anchors.Count = 0 Then Return 0

            ' Resetting first drops results from earlier runs; the lists are then filled only by
            ' the loop below.
            For Each ANC In M1.Anchors
                ANC.IntersectedAnchorTAGS = New List(Of String)
            Next
            ' Every ordered pair is tested, so A against B and B against A are separate calls, and
            ' each anchor's list is filled only from its own outer pass.
            For i001 As Integer = 0 To M1.Anchors.Count - 1 Step 1
                For i002 As Integer = 0 To M1.Anchors.Count - 1 Step 1
                    If i001 = i002 Then
                        Continue For
                    End If
                    ' Skips a tag already recorded, which happens only when two anchors share a
                    ' tag, so no tag is listed twice.
                    If M1.Anchors(i001).IntersectedAnchorTAGS.Contains(M1.Anchors(i002).Tag) = True Then Continue For
                    If AnchorsInteresect(M1.Anchors(i001), M1.Anchors(i002), M1) Then
                        M1.Anchors(i001).IntersectedAnchorTAGS.Add(M1.Anchors(i002).Tag)
                    End If
                Next
            Next


            ' Gives the same count that NumberOfIntersectingAnchors returns.
            Dim counter As Integer = 0
            For Each ANC In M1.Anchors
                If ANC.IntersectedAnchorTAGS.Count > 0 Then counter += 1
            Next

            Return counter

        End Function

        Friend Shared Function NumberOfIntersectingAnchors(ByRef M1 As CountryLookup.ProjectModel) As Integer

            Dim out As Integer = 0

            For Each ANC In M1.Anchors
                If ANC.IntersectedAnchorTAGS.Count > 0 Then out += 1
            Next

            Return out

        End Function
        Friend Shared Function GeneratenTableReport(ByRef M1 As CountryLookup.ProjectModel) As String(,)
            Dim ROWS As Integer = 0
            For Each ANC In M1.Anchors
                If ANC.IntersectedAnchorTAGS.Count > 0 Then ROWS += 1
            Next

            ' VB bounds are upper indices, giving 2 columns and ROWS+1 rows; row 0 holds the
            ' localized headers.
            Dim Table(1, ROWS) As String
            Table(0, 0) = dk.Long_Strings(552, Localization.language)
            Table(1, 0) = dk.Long_Strings(553, Localization.language)

            Dim i As Integer = 0

            For Each ANC In M1.Anchors
                Dim k As Integer

                If ANC.IntersectedAnchorTAGS.Count > 0 Then
                    i += 1
                    Table(0, i) = ANC.Name
                    Dim st As String = ""
                    For Each tagi In ANC.IntersectedAnchorTAGS
                        ' Tags that match no anchor (index below zero) are skipped.
                        k = AnchorModule2.Anchor.ReturnIndexFromTag(M1.Anchors, tagi)
                        If k >= 0 Then st = st + M1.Anchors(k).Name + ", "
                    Next
                    ' e.g. "A2, A5, " becomes "A2, A5"; if no tag resolved, a localized fallback
                    ' text fills the cell instead.
                    If st.EndsWith(", ") Then st = st.Substring(0, st.Length - 2)
                    If st = "" Then st = dk.Long_Strings(1028, Localization.language)
                    Table(1, i) = st

                End If

            Next

            Return Table
        End Function
    End Class

End Module
