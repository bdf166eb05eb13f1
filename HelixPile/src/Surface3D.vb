' Surface3D describes one ground or excavation surface across the stages of a design. The parallel
' arrays IsActive and Zuser give, per stage index, whether the surface exists and its elevation.
' AddStage, DeleteStage, InsertStage and AdjustStagesToNMAX resize both arrays together, and
' shared overloads apply add, delete and insert to a whole list of surfaces. A surface is placed
' either from a perimeter (UsePerimeter, PerimeterIndex) or from topo points, which
' SetSurfaceDTMwithoutGrid triangulates into DtmLite and GetDtm turns into a cached sDtm on
' demand. Copy and CloneList duplicate surfaces, and ToString and StringToSurface3D write and read
' one delimited text record in a shared field order.
Partial Module SurfaceModel
    Partial Public Class Surface3D
        ''' <summary>
        ''' Values for Type; elsewhere in this class Type is set and compared with the bare literals
        ''' 0 and 1 rather than these names.
        ''' </summary>
        Public Const TypeNone = 0
        Public Const TypeNatural = 1
        Public Const TypeExcavation = 2
        Public Const TypeRetaining = 3

        Public Name As String
        Public UsePerimeter As Boolean
        Public PerimeterIndex As Integer
        Public PerimeterTag As String = ""
        ''' <summary>
        ''' These force flags are only copied by Copy and carried through the text record in this
        ''' class.
        ''' </summary>
        Public ForceZ As Boolean
        Public ForceZfix As Boolean
        Public ForceZvar As Boolean
        Public ForceZper As Boolean
        ''' <summary>
        ''' NFIX and NVAR hold numbers that Examine_Surface3D renumbers to positions in a lookup
        ''' array; they may be Nothing, which Copy and ToString treat as an empty list.
        ''' </summary>
        Public NFIX() As Integer
        Public NVAR() As Integer
        Public Z As Double
        Public Zper As Double
        Public Zfix As Double
        Public Zvar As Double
        Public Type As Integer
        Public MyColor As System.Drawing.Color
        ''' <summary>
        ''' One flag per stage, indexed by stage number; its upper bound defines the stage count
        ''' that Zuser is kept in step with.
        ''' </summary>
        Public IsActive() As Boolean

        '----------------------------------------------------------------
        '---surface definition from perimeter
        '----------------------------------------------------------------
        Public Zuser() As Double    'contains a vector of elevations for each stage for ADDITIONAL SURFACE
        Public UserZ As Boolean     'the elevations in vector Zuser are user defined and not computed from baseline

        '----------------------------------------------------------------------
        'placement of surface from topoGRAPHIC POINTS for NONUSEPERIMETER CASE
        '----------------------------------------------------------------------
        Public TopoPoints As ObbeNiaMark2.TopoPointCollection
        Public UseWallOffset As Boolean
        Public WP_Index As Integer
        Public RefNode As New NodeTools.Node(False)
        Public RefNodeSurvey As New NodeTools.Node(False)
        Public RefAngle As Double
        ''' <summary>
        ''' Per-stage topo point sets; StageTopo2.ReturnStageTopoForStage picks the one for a stage,
        ''' falling back to an earlier one.
        ''' </summary>
        Public StageTopo As New List(Of StageTopo2)   'CASE WITH NOT USEPERIMETER
        ''' <summary>
        ''' DtmLite is the stored triangulation; DTM is a private cache built from it by GetDtm and
        ''' is neither copied by Copy nor written by ToString.
        ''' </summary>
        Public DtmLite As ObbeNiaMark2.Dtm.sDtmLite
        Private DTM As ObbeNiaMark2.Dtm.sDtm
        Public AdjustDueToExcavations As Boolean = True
        Public ExcavationType As Integer = 0

        Public Const ExcavationNone = 0
        Public Const ExcavationCut = 1
        Public Const ExcavationFill = 2

        Public Sub New()
        End Sub

        'this is to retrieve active state of a stage number
        Public Function GetActiveState(ByRef St As Integer) As Boolean

            If IsActive Is Nothing Then
                Return False
            End If
            Dim u As Integer = IsActive.GetUpperBound(0)
            Dim st0 As Integer = Math.Min(St, u)
            Return IsActive(st0)
        End Function
        ''' <summary>
        ''' Scans stages 0 to A and returns the first active one, or -1 if none is active in that
        ''' range; because GetActiveState clamps, A may exceed the stored stages.
        ''' </summary>
        Public Function GetFirstActiveStage(ByRef A As Integer) As Integer
            For i = 0 To A
                If GetActiveState(i) Then
                    Return i
                End If
            Next
            Return -1
        End Function
        ''' <summary>
        ''' Returns the first inactive stage after the first active one, within 0..A; e.g. flags
        ''' True, True, False with A=5 give 2. Inactive stages before activation are ignored, and -1
        ''' means the surface never becomes active or stays active up to A.
        ''' </summary>
        Public Function GetFirstDeactivatedStage(ByRef A As Integer) As Integer
            Dim i0 As Integer = GetFirstActiveStage(A)
            If i0 < 0 Then Return -1
            For i = i0 To A
                If GetActiveState(i) = False Then
                    Return i
                End If
            Next
            Return -1
        End Function

        ''' <summary>
        ''' Builds the sDtm lazily from DtmLite and caches it in DTM; returns Nothing when neither
        ''' exists.
        ''' </summary>
        Public Function GetDtm() As ObbeNiaMark2.Dtm.sDtm
            If DTM Is Nothing Then
                If DtmLite IsNot Nothing Then
                    Dim D As New ObbeNiaMark2.Dtm.sDtm
                    Try
                        D.importFromDTMlite(DtmLite)
                    Catch ex As Exception
                        ' An import failure is only reported in a message box; the partly filled
                        ' sDtm is still cached and returned.
                        MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "")
                    End Try
                    DTM = D
                End If
                Return DTM

            End If

            'if DtmLite has changed
            If DtmLite IsNot Nothing Then
                ' Staleness is detected only by a change in vertex count, so edits that keep the
                ' count, such as MovePlan shifting DtmLite vertices, keep the old cached sDtm.
                If DTM.vertexList.Count <> DtmLite.vertexList.Count Then
                    Dim D As New ObbeNiaMark2.Dtm.sDtm
                    Try
                        D.importFromDTMlite(DtmLite)
                    Catch ex As Exception
                        MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "")
                    End Try
                    DTM = D
                End If

            End If

            Return DTM

        End Function

        ''' <summary>
        ''' Needs at least three topo points to triangulate; with fewer it returns leaving DtmLite
        ''' unchanged. The cached DTM is rebuilt by GetDtm only if the new DtmLite has a different
        ''' vertex count.
        ''' </summary>
        Public Sub SetSurfaceDTMwithoutGrid()
            If TopoPoints Is Nothing Then Exit Sub
            If TopoPoints.Points.Count < 3 Then Exit Sub
            Dim D As New ObbeNiaMark2.Dtm.sDtm
            D.importFromTopoPoints(TopoPoints.Points)
            D.Triangulate()
            DtmLite = D.generateDTMlite

        End Sub
        ''' <summary>
        ''' Grows IsActive and Zuser to upper bound A, filling each new stage with the last existing
        ''' stage's values, e.g. upper bound 2 and A=4 copy stage 2 into stages 3 and 4. IsActive
        ''' must already exist, and an A below the current bound truncates both arrays instead.
        ''' </summary>
        Public Sub AddStage(ByRef A As Integer)

            Dim u As Integer = IsActive.GetUpperBound(0)
            ReDim Preserve IsActive(A)
            ReDim Preserve Zuser(A)
            ' With an empty IsActive (upper bound -1) the new entries keep their defaults, False
            ' and 0.
            If u >= 0 Then
                For i = u + 1 To A
                    IsActive(i) = IsActive(u)
                    Zuser(i) = Zuser(u)
                Next
            End If

        End Sub
        ''' <summary>
        ''' Applies the same AddStage to every surface in B so their stage arrays stay aligned; a
        ''' Nothing list is ignored.
        ''' </summary>
        Public Shared Sub AddStage(ByRef A As Integer, ByRef B As List(Of Surface3D))

            If B IsNot Nothing Then
                For Each S In B
                    S.AddStage(A)
                Next
            End If

        End Sub
        ''' <summary>
        ''' Removes stage A from both arrays; a surface with a single stage keeps it, and an index
        ''' outside 0..upper bound is ignored.
        ''' </summary>
        Public Sub DeleteStage(ByRef A As Integer)

            Dim u As Integer = IsActive.GetUpperBound(0)

            If u = 0 Then Exit Sub
            If A < 0 Or A > u Then Exit Sub

            Call Array_RemoveItem(IsActive, A)
            Call Array_RemoveItem(Zuser, A)

        End Sub
        ''' <summary>
        ''' Deletes the same stage from every surface in B so stage numbering stays aligned across
        ''' the list.
        ''' </summary>
        Public Shared Sub DeleteStage(ByRef A As Integer, ByRef B As List(Of Surface3D))

            If B IsNot Nothing Then
                For Each S In B
                    S.DeleteStage(A)
                Next
            End If

        End Sub

        Public Shared Sub InsertStage(ByRef A As Integer, ByRef B As Integer, ByRef C As List(Of Surface3D))

            If C IsNot Nothing Then
                For Each S In C
                    S.InsertStage(A, B)
                Next
            End If

        End Sub

        ''' <summary>
        ''' First grows the arrays to reach stage B if needed; only the first AddStage call grows
        ''' them, since later iterations find the bound already at B. Then stage A's flag and
        ''' elevation are duplicated through Array_InsertPoint at index A, so A must be a valid
        ''' stage.
        ''' </summary>
        Public Sub InsertStage(ByRef A As Integer, ByRef B As Integer)
            'insert a stage after stage A
            Dim u As Integer = IsActive.GetUpperBound(0)
            If u < B Then
                For i = u + 1 To B
                    AddStage(B)
                Next

            End If

            Call Array_InsertPoint(IsActive, IsActive(A), A)
            Call Array_InsertPoint(Zuser, Zuser(A), A)

        End Sub
        ''' <summary>
        ''' Makes the stage arrays' upper bound equal A: grows them with AddStage, or deletes from
        ''' the top down so each DeleteStage index is still valid; deletion stops at one stage
        ''' because DeleteStage refuses to remove the last one.
        ''' </summary>
        Public Sub AdjustStagesToNMAX(ByRef A As Integer)
            Dim u As Integer = IsActive.GetUpperBound(0)
            If u < A Then
                AddStage(A)

                Exit Sub
            End If
            If u > A Then
                For i = u To A + 1 Step -1
                    DeleteStage(i)
                Next
            End If

        End Sub
        ''' <summary>
        ''' Builds a new natural surface (Type 0) tied to perimeter 0, active at every stage, with
        ''' each stage's elevation taken from the first point of wall 0's left surface at that
        ''' stage. GetNumberOfStages serves as the upper bound, so the arrays get
        ''' GetNumberOfStages+1 entries; the parameter Z is the design section and shadows the field
        ''' Z.
        ''' </summary>
        Public Function SetDefault_NaturalSurface(ByRef LX As List(Of GeometryHelpers.NodeWithLayers), ByRef Z As SummaryTableBuilder.DesignSection) As Surface3D

            Dim S3D As New Surface3D
            S3D.Name = "NATURAL"
            S3D.Type = 0
            S3D.MyColor = Drawing.Color.Tan
            S3D.UsePerimeter = True
            S3D.PerimeterIndex = 0

            ReDim S3D.IsActive(Z.GetNumberOfStages)
            ReDim S3D.Zuser(Z.GetNumberOfStages)
            S3D.UserZ = False
            For j = 0 To Z.GetNumberOfStages
                S3D.IsActive(j) = True
                S3D.Zuser(j) = Z.Walls(0).Stages(j).LeftSurface(0).Y
            Next

            Return S3D
        End Function
        ''' <summary>
        ''' Builds a new excavation surface (Type 1) on perimeter iPER with user-defined elevations:
        ''' ISDTM -1 takes each stage's wall 0 left surface elevation, 1 the right one, and any
        ''' other value leaves every Zuser entry at 0. NFIX and NVAR start as Nothing.
        ''' </summary>
        Public Function SetDefault_ExcavationSurface(ByRef LX As List(Of GeometryHelpers.NodeWithLayers), ByRef Z As SummaryTableBuilder.DesignSection, ByRef PERL As List(Of NodeTools.Node), ByRef PER As Perimeters2.Perimeter, ByRef iPER As Integer, ByVal ISDTM As Integer) As Surface3D

            Dim S3D As New Surface3D
            S3D.Name = "EXCAVATION"
            S3D.MyColor = Drawing.Color.Khaki
            S3D.UsePerimeter = True
            S3D.PerimeterIndex = iPER

            ReDim S3D.IsActive(Z.GetNumberOfStages)
            ReDim S3D.Zuser(Z.GetNumberOfStages)
            S3D.UserZ = True
            S3D.Type = 1
            For j = 0 To Z.GetNumberOfStages
                S3D.IsActive(j) = True
                Select Case ISDTM
                    Case -1 'EX VOLUME DTM
                        S3D.Zuser(j) = Z.Walls(0).Stages(j).LeftSurface(0).Y
                    Case 1 'EX FLOOR DTM
                        S3D.Zuser(j) = Z.Walls(0).Stages(j).RightSurface(0).Y
                End Select
            Next
            Try
                S3D.NFIX = Nothing
            Catch ex As Exception

            End Try
            Try
                S3D.NVAR = Nothing
            Catch ex As Exception

            End Try


            Return S3D
        End Function
        ''' <summary>
        ''' Same stage setup as SetDefault_ExcavationSurface but applied to this instance, keeping
        ''' its Name, perimeter link and the other fields.
        ''' </summary>
        Public Sub SetDefault_ExcavationSurfaceOnly(ByRef Z As SummaryTableBuilder.DesignSection, ByVal ISDTM As Integer)

            Me.MyColor = Drawing.Color.Khaki

            ReDim IsActive(Z.GetNumberOfStages)
            ReDim Zuser(Z.GetNumberOfStages)

            Me.UserZ = True
            Me.Type = 1

            For j = 0 To Z.GetNumberOfStages
                IsActive(j) = True
                Select Case ISDTM
                    Case -1 'EX VOLUME DTM
                        Zuser(j) = Z.Walls(0).Stages(j).LeftSurface(0).Y
                    Case 1 'EX FLOOR DTM
                        Zuser(j) = Z.Walls(0).Stages(j).RightSurface(0).Y
                End Select
            Next

            Try
                NFIX = Nothing
            Catch ex As Exception

            End Try
            Try
                NVAR = Nothing
            Catch ex As Exception

            End Try

        End Sub
        ''' <summary>
        ''' Returns the list index of the first perimeter-based surface whose PerimeterIndex equals
        ''' PerIndex, or -1; surfaces placed from topo points are skipped even if their index
        ''' matches.
        ''' </summary>
        Public Shared Function ReturnSurfaceIndexMatchingPerimeterIndex(ByRef DTML As List(Of Surface3D), ByRef PerIndex As Integer) As Integer
            ReturnSurfaceIndexMatchingPerimeterIndex = -1
            For i = 0 To DTML.Count - 1

                If DTML(i).UsePerimeter = False Then Continue For  'skip if it is not from perimeter
                If DTML(i).PerimeterIndex = PerIndex Then
                    Return i
                End If
            Next
        End Function

        ''' <summary>
        ''' Copies S3D1 into a new instance assigned to S3D2; because S3D2 is ByRef, the caller's
        ''' variable is replaced rather than filled in. DtmLite and the cached DTM are not copied,
        ''' so the copy's GetDtm returns Nothing until DtmLite is set again.
        ''' </summary>
        Public Sub Copy(ByRef S3D1 As Surface3D, ByRef S3D2 As Surface3D)

            S3D2 = New Surface3D
            S3D2.Name = S3D1.Name
            S3D2.MyColor = S3D1.MyColor
            S3D2.ForceZ = S3D1.ForceZ
            S3D2.ForceZfix = S3D1.ForceZfix
            S3D2.ForceZper = S3D1.ForceZper
            S3D2.ForceZvar = S3D1.ForceZvar
            S3D2.PerimeterIndex = S3D1.PerimeterIndex
            S3D2.PerimeterTag = S3D1.PerimeterTag
            S3D2.Type = S3D1.Type
            S3D2.UsePerimeter = S3D1.UsePerimeter
            S3D2.UseWallOffset = S3D1.UseWallOffset
            S3D2.UserZ = S3D1.UserZ
            S3D2.Z = S3D1.Z
            S3D2.Zper = S3D1.Zper
            S3D2.Zfix = S3D1.Zfix
            S3D2.Zvar = S3D1.Zvar
            S3D2.AdjustDueToExcavations = S3D1.AdjustDueToExcavations
            S3D2.ExcavationType = S3D1.ExcavationType

            Dim u As Integer
            ' A Nothing array makes GetUpperBound throw; the catch maps that to -1 so the copy
            ' gets Nothing as well.
            Try
                u = S3D1.NFIX.GetUpperBound(0)
            Catch ex As Exception
                u = -1
            End Try
            If u < 0 Then
                S3D2.NFIX = Nothing
            Else
                ReDim Preserve S3D2.NFIX(u)
                For i = 0 To u
                    S3D2.NFIX(i) = S3D1.NFIX(i)
                Next
            End If

            Try
                u = S3D1.NVAR.GetUpperBound(0)
            Catch ex As Exception
                u = -1
            End Try
            If u < 0 Then
                S3D2.NVAR = Nothing
            Else
                ReDim Preserve S3D2.NVAR(u)
                For i = 0 To u
                    S3D2.NVAR(i) = S3D1.NVAR(i)
                Next
            End If

            Try
                u = S3D1.IsActive.GetUpperBound(0)
            Catch ex As Exception
                u = -1
            End Try

            ' With no stage flags the copy still gets one stage, and Zuser, if present, is copied
            ' whole by Array_Copy.
            If u < 0 Then
                ReDim S3D2.IsActive(0)
                ReDim S3D2.Zuser(0)
                If S3D1.Zuser IsNot Nothing Then Call Array_Copy(S3D1.Zuser, S3D2.Zuser)
            Else
                ReDim Preserve S3D2.IsActive(u)
                ReDim Preserve S3D2.Zuser(u)
                ' The source Zuser is resized to match IsActive so the loop below can read u+1
                ' entries; this changes S3D1 itself.
                ReDim Preserve S3D1.Zuser(u)
                For i = 0 To u
                    S3D2.IsActive(i) = S3D1.IsActive(i)
                    S3D2.Zuser(i) = S3D1.Zuser(i)
                Next
            End If


            S3D2.UseWallOffset = S3D1.UseWallOffset
            S3D2.WP_Index = S3D1.WP_Index
            Call Copy_Node3D(S3D1.RefNode, S3D2.RefNode)
            Call Copy_Node3D(S3D1.RefNodeSurvey, S3D2.RefNodeSurvey)

            S3D2.RefAngle = S3D1.RefAngle
            If S3D1.TopoPoints IsNot Nothing Then
                S3D2.TopoPoints = DeepExLink.Utilities.XML.CloneThroughSerialization(S3D1.TopoPoints)
            End If


            If S3D1.StageTopo IsNot Nothing Then
                For Each st In S3D1.StageTopo
                    S3D2.StageTopo.Add(st.Clone)
                Next


            End If
        End Sub
        ''' <summary>
        ''' Removes the surface at index I; an invalid index or a Nothing list is ignored because
        ''' every exception is caught.
        ''' </summary>
        Public Sub Delete_Surface3D(ByRef DTM As List(Of Surface3D), ByRef I As Integer)

            Try
                DTM.RemoveAt(I)
            Catch ex As Exception

            End Try

        End Sub

        ''' <summary>
        ''' Copy replaces NS through its ByRef parameter, so the list receives the fresh copy rather
        ''' than the empty Surface3D created here.
        ''' </summary>
        Public Shared Function CloneList(ByRef A As List(Of Surface3D)) As List(Of Surface3D)

            CloneList = New List(Of Surface3D)
            For Each SRF In A
                Dim NS As New Surface3D
                SRF.Copy(SRF, NS)
                CloneList.Add(NS)
            Next

        End Function
        ''' <summary>
        ''' Renumbers NFIX and NVAR entries to their positions in C: an entry equal to C(j) becomes
        ''' j, and entries not found in C are collected in MEM and removed. It then checks that
        ''' PerimeterIndex occurs in E; if not, or if E is Nothing, the surface is detached from its
        ''' perimeter with UsePerimeter False and index 0.
        ''' </summary>
        Public Function Examine_Surface3D(ByRef NODES As List(Of NodeTools.Node), ByRef PERL As List(Of GeometryHelpers.NodeWithLayers), ByRef C() As Integer, ByRef D() As Integer, ByRef E() As Integer) As Boolean

            Dim MEM(-1) As Integer
            Dim i As Integer, j As Integer
            Dim k As Integer, kk As Integer
            Dim esito1 As Boolean = False
            Dim esito2 As Boolean = False
            Dim esito3 As Boolean = False


            Dim uN As Integer
            Try
                uN = NODES.Count - 1
            Catch ex As Exception

            End Try

            Dim uP As Integer
            Try
                uP = PERL.Count - 1
            Catch ex As Exception

            End Try


            'verify D in DTM data
            Try
                ' If NFIX is Nothing GetUpperBound throws and esito1 stays False; a Nothing C
                ' fails inside the per-entry try, so every entry is then kept unchanged.
                Dim uu As Integer = Me.NFIX.GetUpperBound(0)
                kk = -1
                For i = 0 To uu
                    Try
                        Dim ubC As Integer = C.GetUpperBound(0)
                        For j = 0 To ubC
                            ' Example: C = {10, 20, 30} and NFIX = {30, 15} give NFIX(0) = 2 and
                            ' mark index 1 for removal.
                            If C(j) = NFIX(i) Then
                                NFIX(i) = j
                                GoTo 1
                            End If
                        Next
                        kk = kk + 1
                        ReDim Preserve MEM(kk)
                        MEM(kk) = i
1:
                    Catch ex As Exception

                    End Try

                Next
                If kk >= 0 Then
                    Array_RemoveItems(NFIX, MEM)
                End If
                esito1 = True

            Catch
                esito1 = False
            End Try

            'verify E in DTM data
            Try
                Dim uu As Integer = Me.NVAR.GetUpperBound(0)
                ' MEM is reused from the NFIX pass; resetting kk to -1 makes the first ReDim
                ' Preserve shrink it, so only entries found missing in this pass are removed.
                kk = -1
                For i = 0 To uu
                    Try
                        Dim ubC As Integer = C.GetUpperBound(0)
                        For j = 0 To ubC
                            If C(j) = Me.NVAR(i) Then
                                NVAR(i) = j
                                GoTo 2

                            End If
                        Next
                        kk = kk + 1
                        ReDim Preserve MEM(kk)
                        MEM(kk) = i
2:

                    Catch ex As Exception

                    End Try

                Next
                If kk >= 0 Then
                    Array_RemoveItems(Me.NVAR, MEM)
                End If
                esito2 = True
            Catch
                esito2 = False

            End Try

            'verify I perimeter in DTM data
            Try
                k = PerimeterIndex
                Dim uu As Integer = E.GetUpperBound(0)
                For j = 0 To uu
                    If k = E(j) Then
                        Me.PerimeterIndex = E(j)
                        GoTo 3
                    End If

                Next
                ' Reaching here means PerimeterIndex is not in E; the catch below detaches the
                ' surface from its perimeter.
                Throw New Exception
3:
                esito3 = True
            Catch ex As Exception
                esito3 = False
                Me.UsePerimeter = False
                Me.PerimeterIndex = 0


            End Try
            ' The result is True only when NFIX and NVAR were both Nothing and either the
            ' perimeter check failed or it passed with UsePerimeter already False.
            If esito1 = False And esito2 = False And esito3 = False Then
                Examine_Surface3D = True
            Else
                Examine_Surface3D = False
            End If
            If esito3 And Me.UsePerimeter = (False) And esito1 = False And esito2 = False Then
                Return True

            End If

        End Function
        ''' <summary>
        ''' Writes the surface as one text record: fields separated by SEP with '°' closing each
        ''' group, then the stage upper bound and per-stage Zuser/IsActive pairs, then the NFIX and
        ''' NVAR blocks each led by a marker built from Name, and for VERSION 408 or later the Type.
        ''' StringToSurface3D reads the fields in exactly this order.
        ''' </summary>
        Public Overloads Function ToString(ByRef SEP As String, ByRef VERSION As Double) As String
            Dim j As Integer
            Dim S2 As String = ""

            ' The two legacy flags are derived from Type (1 sets forcefix, 0 sets forcevar);
            ' StringToSurface3D rebuilds Type from them for versions below 409.
            Dim forcefix As Boolean
            If Me.Type = 1 Then forcefix = True
            Dim forcevar As Boolean
            If Me.Type = (0) Then forcevar = True

            S2 = S2 & Me.Name & SEP
            S2 = S2 & Me.ForceZ & SEP
            S2 = S2 & Me.ForceZfix & SEP
            S2 = S2 & Me.ForceZper & SEP
            S2 = S2 & Me.ForceZvar & "°"

            S2 = S2 & Me.PerimeterIndex & SEP
            S2 = S2 & forcefix & SEP
            S2 = S2 & forcevar & SEP
            ' Colour is stored as its ARGB integer and restored with Color.FromArgb.
            S2 = S2 & Me.MyColor.ToArgb & SEP

            S2 = S2 & Me.UsePerimeter & SEP

            S2 = S2 & Me.Z & SEP
            S2 = S2 & Me.Zfix & SEP
            S2 = S2 & Me.Zper & SEP
            S2 = S2 & Me.Zvar & "°"

            S2 = S2 & Me.UserZ & "°"
            S2 = S2 & Me.UseWallOffset & SEP
            S2 = S2 & Me.WP_Index & "°"


            Dim uu As Integer
            Try
                uu = Me.IsActive.GetUpperBound(0)
            Catch ex As Exception
                uu = -1
            End Try
            ' The upper bound, not the count, is written; -1 marks no stages.
            S2 = S2 & uu & "°"
            If Not uu < 0 Then

                For j = 0 To uu
                    S2 = S2 & Me.Zuser(j) & SEP
                    S2 = S2 & Me.IsActive(j) & "°"

                Next
            End If

            S2 = S2 & "D1D2" & Me.Name & "x"
            Try
                uu = NFIX.GetUpperBound(0)
            Catch ex As Exception
                uu = -1
            End Try
            S2 = S2 & uu & "°"
            If uu >= 0 Then
                For j = 0 To uu
                    S2 = S2 & Me.NFIX(j) & "°"
                Next
            End If

            S2 = S2 & "E1E2" & Me.Name & "x"
            Try
                uu = NVAR.GetUpperBound(0)
            Catch ex As Exception
                uu = -1
            End Try
            S2 = S2 & uu & "°"
            If uu >= 0 Then
                For j = 0 To uu
                    S2 = S2 & Me.NVAR(j) & "°"
                Next
            End If


            If VERSION >= 408 = True Then S2 = S2 & Type & "°"

            Return S2

        End Function
        ''' <summary>
        ''' Parses a record produced by ToString starting at index Msn and leaves Msn past what it
        ''' consumed, so the caller can continue reading. Each step takes the text up to the next
        ''' SEP or '°' and converts it implicitly to the field's type; a SEP-terminated token
        ''' advances Msn by its length plus 1, a '°'-terminated one by its length plus 3. Below
        ''' version 404 UseWallOffset and WP_Index are not read and default to True and 0.
        ''' </summary>
        Public Sub StringToSurface3D(ByRef M1 As String, ByRef Msn As Integer, ByRef SEP As String, ByRef verx As Double)

            Dim i As Integer, j As Integer
            Dim B1 As Integer
            Dim Q As String = ""
            Dim cod As Integer

            B1 = M1.IndexOf(SEP, Msn) '--NAME
            Q = M1.Substring(Msn, B1 - Msn)
            Me.Name = Q
            Msn = Msn + Q.Length + 1
            B1 = M1.IndexOf(SEP, Msn)
            Q = M1.Substring(Msn, B1 - Msn)
            Me.ForceZ = Q
            Msn = Msn + Q.Length + 1
            B1 = M1.IndexOf(SEP, Msn)
            Q = M1.Substring(Msn, B1 - Msn)
            Me.ForceZfix = Q
            Msn = Msn + Q.Length + 1

            B1 = M1.IndexOf(SEP, Msn)
            Q = M1.Substring(Msn, B1 - Msn)
            Me.ForceZper = Q
            Msn = Msn + Q.Length + 1

            B1 = M1.IndexOf("°", Msn)
            Q = M1.Substring(Msn, B1 - Msn)
            Me.ForceZvar = Q
            Msn = Msn + Q.Length + 3

            B1 = M1.IndexOf(SEP, Msn)
            Q = M1.Substring(Msn, B1 - Msn)
            Me.PerimeterIndex = Q
            Msn = Msn + Q.Length + 1

            B1 = M1.IndexOf(SEP, Msn)
            Q = M1.Substring(Msn, B1 - Msn)
            Dim val As Boolean = Q
            Msn = Msn + Q.Length + 1

            B1 = M1.IndexOf(SEP, Msn)
            Q = M1.Substring(Msn, B1 - Msn)
            Dim val2 As Boolean = Q
            Msn = Msn + Q.Length + 1

            ' Below version 409 Type comes from the legacy flags; from 408 on it is also read from
            ' the end of the record, and that later read wins, so from 408 up to below 409 the
            ' stored Type is kept.
            If verx < 409 Then
                If val = True Then Me.Type = 1
                If val2 = True Then Me.Type = 0
            End If

            B1 = M1.IndexOf(SEP, Msn)
            Q = M1.Substring(Msn, B1 - Msn)
            Msn = Msn + Q.Length + 1
            cod = Q
            Me.MyColor = Drawing.Color.FromArgb(cod)
            B1 = M1.IndexOf(SEP, Msn)
            Q = M1.Substring(Msn, B1 - Msn)
            Me.UsePerimeter = Q
            Msn = Msn + Q.Length + 1
            B1 = M1.IndexOf(SEP, Msn)
            Q = M1.Substring(Msn, B1 - Msn)
            Me.Z = Q
            Msn = Msn + Q.Length + 1
            B1 = M1.IndexOf(SEP, Msn)
            Q = M1.Substring(Msn, B1 - Msn)
            Me.Zfix = Q
            Msn = Msn + Q.Length + 1

            B1 = M1.IndexOf(SEP, Msn)
            Q = M1.Substring(Msn, B1 - Msn)
            Me.Zper = Q
            Msn = Msn + Q.Length + 1

            B1 = M1.IndexOf("°", Msn)
            Q = M1.Substring(Msn, B1 - Msn)
            Me.Zvar = Q
            Msn = Msn + Q.Length + 3

            B1 = M1.IndexOf("°", Msn)
            Q = M1.Substring(Msn, B1 - Msn)
            Me.UserZ = Q
            Msn = Msn + Q.Length + 3
            If verx >= 404 Then
                B1 = M1.IndexOf(SEP, Msn)
                Q = M1.Substring(Msn, B1 - Msn)
                Me.UseWallOffset = Q
                Msn = Msn + Q.Length + 1

                B1 = M1.IndexOf("°", Msn)
                Q = M1.Substring(Msn, B1 - Msn)
                Me.WP_Index = Q
                Msn = Msn + Q.Length + 3
            Else
                UseWallOffset = True
                WP_Index = 0
            End If

            B1 = M1.IndexOf("°", Msn)
            Q = M1.Substring(Msn, B1 - Msn)
            ' i is the stage upper bound written by ToString; -1 yields a single inactive stage
            ' and leaves Zuser as it was.
            i = Q
            Msn = Msn + Q.Length + 3

            If i >= 0 Then
                ReDim Me.IsActive(i)
                ReDim Me.Zuser(i)

                For j = 0 To i
                    B1 = M1.IndexOf(SEP, Msn)
                    Q = M1.Substring(Msn, B1 - Msn)
                    Me.Zuser(j) = Q
                    Msn = Msn + Q.Length + 1
                    B1 = M1.IndexOf("°", Msn)
                    Q = M1.Substring(Msn, B1 - Msn)
                    Me.IsActive(j) = Q
                    Msn = Msn + Q.Length + 3

                Next
            Else
                ReDim Me.IsActive(0)

            End If

            ' Skips the marker token before the NFIX upper bound; a negative bound clears NFIX,
            ' and the NVAR block below is read the same way.
            B1 = M1.IndexOf("°", Msn) '--NFIX
            Q = M1.Substring(Msn, B1 - Msn)
            Msn = Msn + Q.Length + 3
            B1 = M1.IndexOf("°", Msn)
            Q = M1.Substring(Msn, B1 - Msn)
            i = Q
            Msn = Msn + Q.Length + 3
            If i >= 0 Then
                ReDim Me.NFIX(i)
                For j = 0 To i
                    B1 = M1.IndexOf("°", Msn)
                    Q = M1.Substring(Msn, B1 - Msn)
                    Me.NFIX(j) = Q
                    Msn = Msn + Q.Length + 3

                Next
            Else
                Try
                    Me.NFIX = Nothing

                Catch ex As Exception

                End Try
            End If

            B1 = M1.IndexOf("°", Msn) '--NVAR
            Q = M1.Substring(Msn, B1 - Msn)
            Msn = Msn + Q.Length + 3
            B1 = M1.IndexOf("°", Msn)
            Q = M1.Substring(Msn, B1 - Msn)
            i = Q
            Msn = Msn + Q.Length + 3
            If i >= 0 Then
                ReDim Me.NVAR(i)
                For j = 0 To i
                    B1 = M1.IndexOf("°", Msn)
                    Q = M1.Substring(Msn, B1 - Msn)
                    Me.NVAR(j) = Q
                    Msn = Msn + Q.Length + 3

                Next
            Else

                Try
                    Me.NVAR = Nothing
                Catch ex As Exception

                End Try

            End If

            If verx >= 408 Then Me.Type = UnitConversions.GetTextToCharNew(M1, Msn, "°"c)

        End Sub
    End Class
End Module
