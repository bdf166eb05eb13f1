Partial Module BuildingModel

#Region "Classes"

    Partial Public Class Column

#Region "Modify units"
        ''' <summary>
        ''' Converts the column in place. The material is converted first, then the point arrays and
        ''' Weight are scaled by U.PoissonRatio, then the section, then the six end coordinates are
        ''' scaled by U.L. Rounding is optional and comes last.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            ModifyUnits_STRMaterial(Material, U, DoRound)
            ' The loop bound is taken from BottomPoints alone, so TopPoints must have at least as
            ' many entries or the indexing throws.
            Dim mxP As Integer = BottomPoints.GetUpperBound(0)
            For p = 0 To mxP
                BottomPoints(p) *= U.PoissonRatio
                TopPoints(p) *= U.PoissonRatio
            Next p
            ModifyUnits_BuildingSection(SEC, U, DoRound)
            Weight *= U.PoissonRatio
            BottomX *= U.L
            TopX *= U.L
            BottomY *= U.L
            TopY *= U.L
            BottomZ *= U.L
            TopZ *= U.L
            ' Rounding runs only after every scaling step, so each value is rounded once: Weight
            ' to U.rF digits and the coordinates to U.h digits.
            If DoRound = True Then
                Weight = Math.Round(Weight, U.rF)
                BottomX = Math.Round(BottomX, U.h)
                BottomY = Math.Round(BottomY, U.h)
                BottomZ = Math.Round(BottomZ, U.h)
                TopX = Math.Round(TopX, U.h)
                TopY = Math.Round(TopY, U.h)
                TopZ = Math.Round(TopZ, U.h)
            End If
        End Sub
#End Region

    End Class

    Partial Public Class Beam2
        ''' <summary>
        ''' Per-stage flags indexed by stage. Redim_ForStages sizes this array to 0..StageMax, and
        ''' the drawing routines read it with the stage passed in as ac.
        ''' </summary>
        Public IsActive() As Boolean
        Public SEC As Section
        Public Material As MaterialRoutines.Material
        Public StartX, StartY, StartZ, EndX, EndY, EndZ As Double
        Public StartRestraints() As Double
        Public EndRestraints() As Double
        Public Weight As Double
        Public Level_N As Integer
        ''' <summary>
        ''' The support tables are indexed (support, stage). SupportMax sets the first dimension and
        ''' StageMax sets the second.
        ''' </summary>
        Public SupportsItems(,) As Boolean
        ''' <summary>
        ''' Holds one entry per support, not one per stage.
        ''' </summary>
        Public SupType() As Integer
        Public SupportFlagsI(,) As Integer
        Public SupportFlagsJ(,) As Integer
        Public SupportFlagsK(,) As Integer
        Public SupIndex(,) As Integer
        Public IsSupportedOnCol() As Boolean
        ''' <summary>
        ''' These six column indices are written and read as plain integers by ToString and
        ''' String_ToBuildingBeam, and Copy transfers them unchanged.
        ''' </summary>
        Public Sup_ColIndex1I As Integer
        Public Sup_ColIndex1J As Integer
        Public Sup_ColIndex1K As Integer
        Public Sup_ColIndex2I As Integer
        Public Sup_ColIndex2J As Integer
        Public Sup_ColIndex2K As Integer
        Public IsSupportedOnFooting As Boolean

#Region "Constructor"
        Public Sub New()

        End Sub
        Public Sub New(ByVal Count As Integer)

        End Sub
#End Region

#Region "Re dimension"
        ''' <summary>
        ''' Resizes the stage and support arrays while keeping existing values. A StageMax of -1
        ''' gives empty stage arrays. ReDim Preserve can change only the last dimension of a
        ''' multi-dimensional array, so on already-sized 2D arrays SupportMax must equal the current
        ''' first bound or the call throws. The stage dimension can change freely.
        ''' </summary>
        Public Sub Redim_ForStages(ByRef StageMax As Integer, ByRef SupportMax As Integer)
            ReDim Preserve IsActive(0 To StageMax)
            ReDim Preserve IsSupportedOnCol(0 To StageMax)
            ReDim Preserve StartRestraints(0 To StageMax)
            ReDim Preserve EndRestraints(0 To StageMax)
            ' A negative SupportMax leaves every support array untouched, including any that are
            ' still Nothing.
            If SupportMax >= 0 Then
                ReDim Preserve SupType(0 To SupportMax)
                ReDim Preserve SupportsItems(0 To SupportMax, 0 To StageMax)
                ReDim Preserve SupportFlagsI(0 To SupportMax, 0 To StageMax)
                ReDim Preserve SupportFlagsJ(0 To SupportMax, 0 To StageMax)
                ReDim Preserve SupportFlagsK(0 To SupportMax, 0 To StageMax)
                ReDim Preserve SupIndex(0 To SupportMax, 0 To StageMax)
            End If
        End Sub
#End Region

#Region "Copy"
        ''' <summary>
        ''' Copies this beam into B2, which must already exist. B2's arrays are first resized to
        ''' this beam's bounds through Redim_ForStages, and then the elements are copied one by one.
        ''' </summary>
        Public Sub Copy(ByRef B2 As Beam2)
            Dim mxA As Integer
            ' If IsActive was never sized, GetUpperBound throws. The catch turns that into -1 so
            ' the copy carries on with no stages.
            Try
                mxA = IsActive.GetUpperBound(0)
            Catch ex As Exception
                mxA = -1
            End Try

            B2.IsSupportedOnFooting = Me.IsSupportedOnFooting
            B2.Level_N = Me.Level_N
            ' Material and SEC are assigned directly rather than passed through their own copy
            ' routines.
            B2.Material = Me.Material
            B2.SEC = Me.SEC
            B2.Sup_ColIndex1I = Me.Sup_ColIndex1I
            B2.Sup_ColIndex1J = Me.Sup_ColIndex1J
            B2.Sup_ColIndex1K = Me.Sup_ColIndex1K
            B2.Sup_ColIndex2I = Me.Sup_ColIndex2I
            B2.Sup_ColIndex2J = Me.Sup_ColIndex2J
            B2.Sup_ColIndex2K = Me.Sup_ColIndex2K
            B2.Weight = Me.Weight
            B2.StartX = Me.StartX
            B2.EndX = Me.EndX
            B2.StartY = Me.StartY
            B2.EndY = Me.EndY
            B2.StartZ = Me.StartZ
            B2.EndZ = Me.EndZ
            ' Unlike IsActive, SupType has no guard here and must already be allocated, or this
            ' line throws.
            Dim mxG As Integer = SupType.GetUpperBound(0)
            B2.Redim_ForStages(mxA, mxG)
            ' When mxA is -1 the stage loop is skipped. SupType is still copied below because it
            ' is not indexed by stage.
            If mxA >= 0 Then
                For a = 0 To mxA
                    B2.IsActive(a) = Me.IsActive(a)
                    B2.IsSupportedOnCol(a) = Me.IsSupportedOnCol(a)
                    B2.StartRestraints(a) = Me.StartRestraints(a)
                    B2.EndRestraints(a) = Me.EndRestraints(a)
                    For g = 0 To mxG
                        B2.SupportFlagsI(g, a) = Me.SupportFlagsI(g, a)
                        B2.SupportFlagsJ(g, a) = Me.SupportFlagsJ(g, a)
                        B2.SupportFlagsK(g, a) = Me.SupportFlagsK(g, a)
                        B2.SupIndex(g, a) = Me.SupIndex(g, a)
                        B2.SupportsItems(g, a) = Me.SupportsItems(g, a)
                    Next g
                Next a
            End If

            For g = 0 To mxG
                B2.SupType(g) = Me.SupType(g)
            Next g
        End Sub
#End Region

#Region "ToString"

        ''' <summary>
        ''' Appends the beam to S as text that String_ToBuildingBeam reads back in the same order.
        ''' The output is: a line with the level, footing flag, six column indices and weight; a
        ''' line with the six coordinates; the section and material text; a line with the two array
        ''' bounds; then the per-stage rows. Both routines must change together.
        ''' </summary>
        Public Sub ToString(ByRef S As String, ByRef Spacer As String, ByRef VERSİON As Double)
            S += Me.Level_N & Spacer
            S += Me.IsSupportedOnFooting & Spacer
            S += Me.Sup_ColIndex1I & Spacer
            S += Me.Sup_ColIndex1J & Spacer
            S += Me.Sup_ColIndex1K & Spacer
            S += Me.Sup_ColIndex2I & Spacer
            S += Me.Sup_ColIndex2J & Spacer
            S += Me.Sup_ColIndex2K & Spacer
            S += Me.Weight & vbCrLf
            S += Me.StartX & Spacer
            S += Me.StartY & Spacer
            S += Me.StartZ & Spacer
            S += Me.EndX & Spacer
            S += Me.EndY & Spacer
            S += Me.EndZ & vbCrLf
            Section_ToString(SEC, S, Spacer)
            Dim MatToString As String = MaterialRoutines.Material_ToString(Material, Spacer, VERSİON)
            S += MatToString
            ' IsActive must be sized at this point. An empty array gives mxA = -1, and no stage
            ' rows are written.
            Dim mxA As Integer = Me.IsActive.GetUpperBound(0)
            ' The support count comes from SupportFlagsI, but SupType is indexed with the same
            ' bound below, so both arrays need matching first bounds.
            Dim mxG As Integer = SupportFlagsI.GetUpperBound(0)
            S += CStr(mxA) & Spacer & CStr(mxG) & vbCrLf
            For a = 0 To mxA
                S += Me.IsActive(a) & Spacer
                S += Me.IsSupportedOnCol(a) & Spacer
                S += Me.StartRestraints(a) & Spacer
                ' EndRestraints gets no trailing spacer here. One is added below only when support
                ' rows follow; otherwise the stage ends with the line break.
                S += Me.EndRestraints(a)
                If mxG >= 0 Then
                    S += Spacer
                    ' The first support's fields continue the stage line, and each support ends
                    ' with a line break, so a stage with two supports spans two lines. SupType is
                    ' written again for every stage even though it holds one value per support.
                    For g = 0 To mxG
                        S += Me.SupportFlagsI(g, a) & Spacer
                        S += Me.SupportFlagsJ(g, a) & Spacer
                        S += Me.SupportFlagsK(g, a) & Spacer
                        S += Me.SupIndex(g, a) & Spacer
                        S += Me.SupportsItems(g, a) & Spacer
                        S += Me.SupType(g) & vbCrLf
                    Next g
                Else
                    S += vbCrLf
                End If
            Next a
        End Sub

#End Region

#Region "String_ToBuildingBeam"

        ''' <summary>
        ''' Parses the text written by ToString, starting at Index, and leaves Index just past the
        ''' last line break it consumed so the caller can read the next item. Index advances by the
        ''' field length plus 1 after a spacer and plus 2 after vbCrLf, so Spacer must be exactly
        ''' one character. For example, with Spacer "," and S beginning "3,True,", Index 0 finds the
        ''' comma at 1, reads "3" and moves Index to 2.
        ''' </summary>
        Public Sub String_ToBuildingBeam(ByRef S As String, ByRef Index As Integer, ByRef Spacer As String, ByRef VERSİON As Double)
            Dim EndIndex = S.IndexOf(Spacer, Index)
            Dim fieldText As String = S.Substring(Index, EndIndex - Index)
            ' CInt, CBool and CDbl follow the current culture, as does the concatenation in
            ' ToString. If a spacer is missing, IndexOf returns -1 and Substring throws.
            Me.Level_N = CInt(fieldText)
            Index = Index + fieldText.Length + 1
            EndIndex = S.IndexOf(Spacer, Index)
            fieldText = S.Substring(Index, EndIndex - Index)
            IsSupportedOnFooting = CBool(fieldText)
            Index = Index + fieldText.Length + 1
            EndIndex = S.IndexOf(Spacer, Index)
            fieldText = S.Substring(Index, EndIndex - Index)
            Sup_ColIndex1I = CInt(fieldText)
            Index = Index + fieldText.Length + 1
            EndIndex = S.IndexOf(Spacer, Index)
            fieldText = S.Substring(Index, EndIndex - Index)
            Sup_ColIndex1J = CInt(fieldText)
            Index = Index + fieldText.Length + 1
            EndIndex = S.IndexOf(Spacer, Index)
            fieldText = S.Substring(Index, EndIndex - Index)
            Sup_ColIndex1K = CInt(fieldText)
            Index = Index + fieldText.Length + 1
            EndIndex = S.IndexOf(Spacer, Index)
            fieldText = S.Substring(Index, EndIndex - Index)
            Sup_ColIndex2I = CInt(fieldText)
            Index = Index + fieldText.Length + 1
            EndIndex = S.IndexOf(Spacer, Index)
            fieldText = S.Substring(Index, EndIndex - Index)
            Sup_ColIndex2J = CInt(fieldText)
            Index = Index + fieldText.Length + 1
            EndIndex = S.IndexOf(Spacer, Index)
            fieldText = S.Substring(Index, EndIndex - Index)
            Sup_ColIndex2K = CInt(fieldText)
            Index = Index + fieldText.Length + 1
            ' The weight ends the first line, so its end is found at vbCrLf and Index skips two
            ' characters.
            EndIndex = S.IndexOf(vbCrLf, Index)
            fieldText = S.Substring(Index, EndIndex - Index)
            Me.Weight = CDbl(fieldText)
            Index = Index + fieldText.Length + 2
            EndIndex = S.IndexOf(Spacer, Index)
            fieldText = S.Substring(Index, EndIndex - Index)
            Me.StartX = CDbl(fieldText)
            Index = Index + fieldText.Length + 1
            EndIndex = S.IndexOf(Spacer, Index)
            fieldText = S.Substring(Index, EndIndex - Index)
            Me.StartY = CDbl(fieldText)
            Index = Index + fieldText.Length + 1
            EndIndex = S.IndexOf(Spacer, Index)
            fieldText = S.Substring(Index, EndIndex - Index)
            Me.StartZ = CDbl(fieldText)
            Index = Index + fieldText.Length + 1
            EndIndex = S.IndexOf(Spacer, Index)
            fieldText = S.Substring(Index, EndIndex - Index)
            Me.EndX = CDbl(fieldText)
            Index = Index + fieldText.Length + 1
            EndIndex = S.IndexOf(Spacer, Index)
            fieldText = S.Substring(Index, EndIndex - Index)
            Me.EndY = CDbl(fieldText)
            Index = Index + fieldText.Length + 1
            EndIndex = S.IndexOf(vbCrLf, Index)
            fieldText = S.Substring(Index, EndIndex - Index)
            Me.EndZ = CDbl(fieldText)
            Index = Index + fieldText.Length + 2
            ' The section and material readers receive Index by reference, and the bounds line is
            ' read from wherever they leave it.
            String_ToBuildingSection(SEC, S, Index, Spacer)
            MaterialRoutines.String_ToMaterial(Material, S, Index, Spacer, VERSİON)
            EndIndex = S.IndexOf(Spacer, Index)
            fieldText = S.Substring(Index, EndIndex - Index)
            Dim mxA = CInt(fieldText)
            Index = Index + fieldText.Length + 1
            EndIndex = S.IndexOf(vbCrLf, Index)
            fieldText = S.Substring(Index, EndIndex - Index)
            Dim mxG As Integer = CInt(fieldText)
            Index = Index + fieldText.Length + 2
            'redim again
            Me.Redim_ForStages(mxA, mxG)
            For a = 0 To mxA
                EndIndex = S.IndexOf(Spacer, Index)
                fieldText = S.Substring(Index, EndIndex - Index)
                Me.IsActive(a) = CBool(fieldText)
                Index += fieldText.Length + 1

                EndIndex = S.IndexOf(Spacer, Index)
                fieldText = S.Substring(Index, EndIndex - Index)
                Me.IsSupportedOnCol(a) = CBool(fieldText)
                Index += fieldText.Length + 1

                EndIndex = S.IndexOf(Spacer, Index)
                fieldText = S.Substring(Index, EndIndex - Index)
                Me.StartRestraints(a) = CDbl(fieldText)
                Index += fieldText.Length + 1
                ' This branch mirrors ToString. When supports exist, EndRestraints is followed by
                ' a spacer and the support rows; when there are none, it ends the line.
                If mxG >= 0 Then
                    EndIndex = S.IndexOf(Spacer, Index)
                    fieldText = S.Substring(Index, EndIndex - Index)
                    Me.EndRestraints(a) = CDbl(fieldText)
                    Index += fieldText.Length + 1
                    For g = 0 To mxG
                        EndIndex = S.IndexOf(Spacer, Index)
                        fieldText = S.Substring(Index, EndIndex - Index)
                        Me.SupportFlagsI(g, a) = CInt(fieldText)
                        Index += fieldText.Length + 1

                        EndIndex = S.IndexOf(Spacer, Index)
                        fieldText = S.Substring(Index, EndIndex - Index)
                        Me.SupportFlagsJ(g, a) = CInt(fieldText)
                        Index += fieldText.Length + 1

                        EndIndex = S.IndexOf(Spacer, Index)
                        fieldText = S.Substring(Index, EndIndex - Index)
                        Me.SupportFlagsK(g, a) = CInt(fieldText)
                        Index += fieldText.Length + 1

                        EndIndex = S.IndexOf(Spacer, Index)
                        fieldText = S.Substring(Index, EndIndex - Index)
                        Me.SupIndex(g, a) = CInt(fieldText)
                        Index += fieldText.Length + 1

                        EndIndex = S.IndexOf(Spacer, Index)
                        fieldText = S.Substring(Index, EndIndex - Index)
                        Me.SupportsItems(g, a) = CBool(fieldText)
                        Index += fieldText.Length + 1

                        EndIndex = S.IndexOf(vbCrLf, Index)
                        fieldText = S.Substring(Index, EndIndex - Index)
                        ' SupType(g) is assigned once per stage row, so the value from the last
                        ' stage is the one that remains.
                        Me.SupType(g) = CInt(fieldText)
                        Index += fieldText.Length + 2
                    Next g
                Else
                    EndIndex = S.IndexOf(vbCrLf, Index)
                    fieldText = S.Substring(Index, EndIndex - Index)
                    Me.EndRestraints(a) = CDbl(fieldText)
                    Index += fieldText.Length + 2
                End If
            Next a

        End Sub

#End Region

#Region "Modify units"

        ''' <summary>
        ''' Converts the beam in place. The section and material go through their own routines, the
        ''' restraints and Weight are scaled by U.PoissonRatio, and the coordinates by U.L. When
        ''' DoRound is set, the restraints are rounded to U.rF digits and the coordinates to U.h
        ''' digits, while Weight keeps its scaled value.
        ''' </summary>
        Public Sub ModifyUnits_BuildingBeam(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            ModifyUnits_BuildingSection(Me.SEC, U, DoRound)
            ModifyUnits_STRMaterial(Me.Material, U, DoRound)
            ' The bound comes from StartRestraints, so EndRestraints must be at least as long.
            ' Despite the name g, this loop iterates over stages.
            Dim mxG As Integer = Me.StartRestraints.GetUpperBound(0)
            For g = 0 To mxG
                Me.StartRestraints(g) *= U.PoissonRatio
                Me.EndRestraints(g) *= U.PoissonRatio
            Next g
            Me.Weight *= U.PoissonRatio
            Me.StartX *= U.L
            Me.EndX *= U.L
            Me.StartY *= U.L
            Me.EndY *= U.L
            Me.StartZ *= U.L
            Me.EndZ *= U.L
            If DoRound = True Then
                For g = 0 To mxG
                    Me.StartRestraints(g) = Math.Round(Me.StartRestraints(g), U.rF)
                    Me.EndRestraints(g) = Math.Round(Me.EndRestraints(g), U.rF)
                Next g
                Me.StartX = Math.Round(Me.StartX, U.h)
                Me.EndX = Math.Round(Me.EndX, U.h)
                Me.StartY = Math.Round(Me.StartY, U.h)
                Me.EndY = Math.Round(Me.EndY, U.h)
                Me.StartZ = Math.Round(Me.StartZ, U.h)
                Me.EndZ = Math.Round(Me.EndZ, U.h)
            End If
        End Sub

#End Region

#Region "Graphics"
        ''' <summary>
        ''' Draws the beam in elevation for stage ac as a light gray filled rectangle with a black
        ''' outline, with X horizontal and Z vertical. ac must lie within IsActive's bounds, and
        ''' inactive beams draw nothing.
        ''' </summary>
        Public Sub Draw_BuildingBeam2D(ByRef ac As Integer,
                                            ByRef T3 As Drawing.Graphics,
                                            ByRef RTvar As GraphSettings,
                                            ByRef RRx As Double, ByRef Ratio As Double,
                                            ByRef MX As Integer, ByRef MY As Integer,
                                            ByRef Select_SpecficZ_ThisElevDrawn As Boolean)

            If Me.IsActive(ac) = True Then

                ' When the elevation filter is on, the beam is drawn only if both end elevations
                ' lie between RTvar.Ymin and RTvar.Ymax. With the filter off, every active beam is
                ' drawn.
                If Select_SpecficZ_ThisElevDrawn = False OrElse Not (Math.Max(Me.StartZ, Me.EndZ) > RTvar.Ymax Or Math.Min(Me.StartZ, Me.EndZ) < RTvar.Ymin) Then

                    Dim PenBeam As New Pen(Color.Black)
                    ' A GDI+ pen of width 0 draws a line one pixel wide.
                    PenBeam.Width = 0
                    Dim FFF = New Font("Unispace", 5, FontStyle.Regular)
                    ' Screen X starts at the beam's left end. For example, MX = 10, RTvar.Xmin =
                    ' 0, StartX = 6, EndX = 2 and RRx = 20 give DrawLoc1 = 10 + 2*20 = 50 and
                    ' SizeX = 4*20 = 80. The Double results are rounded when assigned to Integer.
                    Dim DrawLoc1 As Integer = MX + (Math.Min(Me.EndX, Me.StartX) - RTvar.Xmin) * RRx
                    ' Screen Y grows downward, so the top edge is StartZ's distance below
                    ' RTvar.Ymax, scaled by Ratio and offset by MY. EndZ does not affect the
                    ' position.
                    Dim DrawLoc2 As Integer = MY + (RTvar.Ymax - Me.StartZ) * Ratio
                    Dim SizeX As Integer = Math.Abs(Me.StartX - Me.EndX) * RRx
                    ' The rectangle's height is the section's CentroidY scaled by Ratio, and it
                    ' extends downward from the beam's Z.
                    Dim SizeY As Integer = Me.SEC.CentroidY * Ratio
                    Dim Brusg As System.Drawing.SolidBrush
                    Brusg = New SolidBrush(Color.LightGray)
                    T3.FillRectangle(Brusg, DrawLoc1, DrawLoc2, SizeX, SizeY)
                    T3.DrawRectangle(PenBeam, DrawLoc1, DrawLoc2, SizeX, SizeY)

                End If
            End If
        End Sub

        ''' <summary>
        ''' Draws the same rectangle as Draw_BuildingBeam2D, except that the plan coordinates of
        ''' both ends are first passed through a rotation about the origin when the angle is
        ''' nonzero.
        ''' </summary>
        Public Sub Draw_BuildingBeam2D_RotatedAxis(ByRef ac As Integer,
                                          ByRef T3 As Drawing.Graphics,
                                          ByRef RTvar As GraphSettings,
                                          ByRef RRx As Double, ByRef Ratio As Double,
                                          ByRef MX As Integer, ByRef MY As Integer,
                                          ByRef Select_SpecficZ_ThisElevDrawn As Boolean,
                                          ByRef BeamsAreRotated_Angle As Double)

            If Me.IsActive(ac) = True Then

                If Select_SpecficZ_ThisElevDrawn = False OrElse Not (Math.Max(Me.StartZ, Me.EndZ) > RTvar.Ymax Or Math.Min(Me.StartZ, Me.EndZ) < RTvar.Ymin) Then

                    Dim PenBeam As New Pen(Color.Black)
                    PenBeam.Width = 0
                    Dim FFF = New Font("Unispace", 5, FontStyle.Regular)
                    Dim SX(1), SY(1) As Double
                    SX(0) = Me.StartX : SY(0) = Me.StartY
                    SX(1) = Me.EndX : SY(1) = Me.EndY
                    ' Both end points are passed together, with pivot 0,0 and the angle converted
                    ' by ToRadians. An angle of exactly 0 skips the call and keeps the stored
                    ' coordinates.
                    If BeamsAreRotated_Angle <> 0 Then GeometryHelpers.Rotate_CoordinatesMult(SX, SY, 0, 0, GeometryHelpers.ToRadians(BeamsAreRotated_Angle))

                    ' Only the rotated X values set the position and width. The rotated Y values
                    ' go unused, and the vertical position still comes from StartZ.
                    Dim DrawLoc1 As Integer = MX + (Math.Min(SX(0), SX(1)) - RTvar.Xmin) * RRx
                    Dim DrawLoc2 As Integer = MY + (RTvar.Ymax - Me.StartZ) * Ratio
                    Dim SizeX As Integer = Math.Abs(SX(0) - SX(1)) * RRx
                    Dim SizeY As Integer = Me.SEC.CentroidY * Ratio
                    Dim Brusg As System.Drawing.SolidBrush
                    Brusg = New SolidBrush(Color.LightGray)
                    T3.FillRectangle(Brusg, DrawLoc1, DrawLoc2, SizeX, SizeY)
                    T3.DrawRectangle(PenBeam, DrawLoc1, DrawLoc2, SizeX, SizeY)

                End If
            End If

        End Sub
#End Region

    End Class

#End Region

End Module
