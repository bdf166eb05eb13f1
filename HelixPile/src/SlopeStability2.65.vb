' Holds a soil nail's input and results, with one entry per construction stage in several parallel
' arrays. FromString fills the object from delimited text, with Version choosing which fields are
' read and which get defaults. Copy and CopyList copy inputs but give each copy freshly sized
' result arrays. The stage editing methods keep IsActive, CustomCap, CapLoss, Tcorroded,
' UseCapacityLoss and UseCustomCap at one shared upper bound, which Copy, AddStage and InsertStage
' read from IsActive. CalcLtotal and SetAngle get the nail length and angle from the anchor and
' end coordinates.
Partial Module SlopeStability2


    Partial Public Class SoilNail



        ' For plates

        Public Sub FromString(ByRef Pos As Integer, ByRef Text As String, ByRef Separator As String, ByRef Version As Double)

            ' Every read shares the ByRef Pos cursor, so the order of these calls must match the
            ' field order in Text; moving one line shifts every later field.
            Name = UnitConversions.GetTextToCharNew(Text, Pos)
            TiebackIndex = UnitConversions.GetTextToCharNew(Text, Pos, Separator, True)
            Ltotal = UnitConversions.GetTextToCharNew(Text, Pos, Separator, True)
            Lfree = UnitConversions.GetTextToCharNew(Text, Pos, Separator, True)
            Lfix = UnitConversions.GetTextToCharNew(Text, Pos, Separator, True)
            Angle = UnitConversions.GetTextToCharNew(Text, Pos, Separator, True)
            Spacing = UnitConversions.GetTextToCharNew(Text, Pos, Separator, True)
            IsPermanent = UnitConversions.GetTextToCharNew(Text, Pos, Separator, True)
            ExamineInternal = UnitConversions.GetTextToCharNew(Text, Pos, Separator, True)
            IncludeShear = UnitConversions.GetTextToCharNew(Text, Pos, Separator, True)
            AnchorX = UnitConversions.GetTextToCharNew(Text, Pos, Separator, True)
            AnchorZ = UnitConversions.GetTextToCharNew(Text, Pos, Separator, True)
            StartX = UnitConversions.GetTextToCharNew(Text, Pos, Separator, True)
            StartZ = UnitConversions.GetTextToCharNew(Text, Pos, Separator, True)
            EndX = UnitConversions.GetTextToCharNew(Text, Pos, Separator, True)
            EndZ = UnitConversions.GetTextToCharNew(Text, Pos, Separator, True)
            nDIV = UnitConversions.GetTextToCharNew(Text, Pos, Separator, True)

            DesignLoad = UnitConversions.GetTextToCharNew(Text, Pos)
            ' The version checks follow the text's order, not their own: 3.249 comes before 3.248
            ' here, and the 3.24 plate block comes after the stage records.
            If (Version >= 3.249) Then
                UsePercentageLoss = UnitConversions.GetTextToCharNew(Text, Pos)
            Else
                UsePercentageLoss = 0
            End If

            If Version >= 3.248 Then
                AnglePlate = UnitConversions.GetTextToCharNew(Text, Pos)
            Else
                ' Older text has no plate angle, so it is set from the nail angle; for example
                ' Angle 20 gives AnglePlate 25.5.
                AnglePlate = Angle + 5.5
            End If
            ' NstagesC is an upper bound, not a count: the loop below reads NstagesC + 1 stage
            ' records, and arrays are sized to match first.
            Dim NstagesC As Integer = UnitConversions.GetTextToCharNew(Text, Pos)

            RedimInputParameters(NstagesC)
            For i = 0 To NstagesC
                IsActive(i) = UnitConversions.GetTextToCharNew(Text, Pos, Separator, True)
                UseCapacityLoss(i) = UnitConversions.GetTextToCharNew(Text, Pos, Separator, True)
                CapLoss(i) = UnitConversions.GetTextToCharNew(Text, Pos, Separator, True)
                Tcorroded(i) = UnitConversions.GetTextToCharNew(Text, Pos, Separator, True)
                UseCustomCap(i) = UnitConversions.GetTextToCharNew(Text, Pos, Separator, True)
                ' The last field of each stage record is read with Chr(24) as the delimiter
                ' instead of Separator.
                CustomCap(i) = UnitConversions.GetTextToCharNew(Text, Pos, Chr(24))
            Next

            If Version >= 3.24 Then
                UsePlate = UnitConversions.GetTextToCharNew(Text, Pos, Separator, True)
                PlateIndex = UnitConversions.GetTextToCharNew(Text, Pos, Separator, True)
                PlatePositionOption = UnitConversions.GetTextToCharNew(Text, Pos, Separator, True)
                PlateConnectOffset = UnitConversions.GetTextToCharNew(Text, Pos, Separator, True)
                PlateUseUserStrength = UnitConversions.GetTextToCharNew(Text, Pos, Separator, True)
                PlateUserStrength = UnitConversions.GetTextToCharNew(Text, Pos)
                ' The plate starts at the anchor point in both branches; text of version 3.241 or
                ' later then overwrites this with its stored location.
                PlateLocation.X = AnchorX
                PlateLocation.Y = AnchorZ

            Else
                ' Texts older than 3.24 have no plate fields, so these fixed defaults are used.
                UsePlate = 1
                PlateIndex = 0
                PlatePositionOption = 1
                PlateConnectOffset = 0.8
                PlateUseUserStrength = 0
                PlateUserStrength = 0.8
                PlateLocation.X = AnchorX
                PlateLocation.Y = AnchorZ

            End If
            If Version >= 3.241 Then
                PlateLocation.X = UnitConversions.GetTextToCharNew(Text, Pos, Separator, True)
                PlateLocation.Y = UnitConversions.GetTextToCharNew(Text, Pos, Separator, True)
                ConnectToFacing = UnitConversions.GetTextToCharNew(Text, Pos, Separator, True)
                FacingIndex = UnitConversions.GetTextToCharNew(Text, Pos)
            End If

        End Sub
        ''' <summary>
        ''' Copies the inputs into S2 and sizes S2's stage arrays from this object's IsActive. S2's
        ''' result arrays are reallocated empty rather than copied.
        ''' </summary>
        Public Sub Copy(ByRef S2 As SoilNail)

            S2.Name = Name
            S2.TiebackIndex = TiebackIndex
            S2.Ltotal = Ltotal
            S2.Lfree = Lfree
            S2.Lfix = Lfix
            S2.Angle = Angle
            S2.IsPermanent = IsPermanent
            S2.ExamineInternal = ExamineInternal
            S2.IncludeShear = IncludeShear
            S2.AnchorX = AnchorX
            S2.AnchorZ = AnchorZ
            S2.StartX = StartX
            S2.StartZ = StartZ
            S2.EndX = EndX
            S2.EndZ = EndZ

            S2.nDIV = nDIV
            S2.DesignLoad = DesignLoad
            S2.UsePercentageLoss = UsePercentageLoss
            S2.Spacing = Spacing
            S2.AnglePlate = AnglePlate
            S2.UsePlate = UsePlate
            S2.PlateIndex = PlateIndex
            S2.PlatePositionOption = PlatePositionOption
            S2.PlateConnectOffset = PlateConnectOffset
            S2.PlateUseUserStrength = PlateUseUserStrength
            S2.PlateUserStrength = PlateUserStrength
            S2.PlateLocation = PlateLocation
            S2.ConnectToFacing = ConnectToFacing
            S2.FacingIndex = FacingIndex

            Dim LS As Integer = IsActive.GetUpperBound(0)
            S2.RedimInputParameters(LS)
            S2.ResetResults(LS)

            For i = 0 To LS
                S2.IsActive(i) = IsActive(i)
                S2.UseCapacityLoss(i) = UseCapacityLoss(i)
                S2.CapLoss(i) = CapLoss(i)
                S2.Tcorroded(i) = Tcorroded(i)
                S2.UseCustomCap(i) = UseCustomCap(i)
                S2.CustomCap(i) = CustomCap(i)
            Next

        End Sub

        ''' <summary>
        ''' Target is cleared first and then gets one new SoilNail per Source item, each filled
        ''' through Copy.
        ''' </summary>
        Public Shared Sub CopyList(ByRef Source As List(Of SoilNail), ByRef Target As List(Of SoilNail))
            Target.Clear()
            For Each Item In Source
                Dim NewItem As New SoilNail
                Item.Copy(NewItem)
                Target.Add(NewItem)
            Next
        End Sub

        ''' <summary>
        ''' ReDim Preserve keeps existing stage values when l grows; new slots hold default values,
        ''' and entries above l are dropped when it shrinks.
        ''' </summary>
        Public Sub RedimInputParameters(ByVal l As Integer)
            ReDim Preserve IsActive(l), CustomCap(l), CapLoss(l), Tcorroded(l), UseCapacityLoss(l), UseCustomCap(l)
        End Sub
        Public Sub ResetResults(ByVal l As Integer)
            ' Without Preserve, every result array is reallocated with default values, so earlier
            ' results are lost. InfluenceMatrix gets 16 rows by l + 1 columns.
            ReDim Fx(l), AxialForce(l), NailDepths(l), Depth(l), DisplacementY(l), InfluenceMatrix(15, l), Resistance2(l), Displacement(l), BendingMoments(l), AxialLoads(l), Curvature(l), Diameters(l), DisplacedY(l), Rotations(l), ElementIndices(l), StressCheck(l), BendingStress(l), ShearStress(l), Resistance(l), Pall(l), Pult(l), PallSTR(l), PallGEO(l), PultSTR(l), PultGEO(l), FS_GEO(l), AnchorCapacity(l), BondStresses(l), Mobilization(l), FacingAnchors(l), Buckling(l), Capacities(l), ConnectionLoads(l), PlateLengths(l), BendingResults(l), DisplacementResults(l), Bending(l)
        End Sub

        Public Sub SetActiveFrom(ByVal FromStage As Integer, ByVal ToStage As Integer, ByRef Value As Boolean, ByVal All As Boolean)
            ' With All set, the given range is ignored and every stage is changed.
            If All Then
                FromStage = 0
                ToStage = IsActive.GetUpperBound(0)
            End If
            ' An index past the array ends the loop inside the Try; stages already set keep Value
            ' and no error reaches the caller.
            Try
                For i = FromStage To ToStage
                    IsActive(i) = Value
                Next
            Catch ex As Exception
            End Try
        End Sub

        Public Sub AddStage()


            ' Grows the stage arrays by one and fills the new last stage from the old last one;
            ' with upper bound 2, stage 3 becomes a copy of stage 2.
            Dim LS As Integer = IsActive.GetUpperBound(0) + 1
            Me.RedimInputParameters(LS)
            Dim k As Integer = LS - 1
            CopyStageInput(k, LS)

        End Sub
        Public Sub DeleteStage(ByRef i As Integer)

            Array_RemoveItem(IsActive, i)
            Array_RemoveItem(CustomCap, i)
            Array_RemoveItem(UseCustomCap, i)
            Array_RemoveItem(CapLoss, i)
            Array_RemoveItem(UseCapacityLoss, i)
            Array_RemoveItem(Tcorroded, i)
            ' The upper bound of IsActive after removal is used as the stage count, and the other
            ' five arrays are resized to it with ReDim Preserve.
            Dim LS As Integer = IsActive.GetUpperBound(0)

            ReDim Preserve CustomCap(LS)
            ReDim Preserve CapLoss(LS)
            ReDim Preserve UseCapacityLoss(LS)
            ReDim Preserve Tcorroded(LS)
            ReDim Preserve UseCustomCap(LS)

        End Sub
        ''' <summary>
        ''' Adds a slot at the end, then shifts stages up one place from the top down so no entry is
        ''' overwritten before it is copied. For stages A, B, C with i = 1, the result is A, B, B,
        ''' C: the new stage at i starts as a copy of the old stage i.
        ''' </summary>
        Public Sub InsertStage(ByRef i As Integer)
            Me.AddStage()
            Dim LS As Integer = IsActive.GetUpperBound(0)
            Try
                For k = LS To i + 1 Step -1
                    CopyStageInput(k - 1, k)
                Next

            Catch ex As Exception

            End Try

        End Sub
        ''' <summary>
        ''' Copies only the six per-stage input arrays; result arrays are left alone.
        ''' </summary>
        Public Sub CopyStageInput(ByRef FromIndex As Integer, ByRef ToIndex As Integer)
            IsActive(ToIndex) = IsActive(FromIndex)
            CustomCap(ToIndex) = CustomCap(FromIndex)
            CapLoss(ToIndex) = CapLoss(FromIndex)
            UseCapacityLoss(ToIndex) = UseCapacityLoss(FromIndex)
            UseCustomCap(ToIndex) = UseCustomCap(FromIndex)
            Tcorroded(ToIndex) = Tcorroded(FromIndex)
        End Sub
        Public Function CalcLtotal() As Double
            ' Straight-line distance from anchor to end; offsets 3 and 4 give 5.
            Return Math.Sqrt((AnchorX - EndX) ^ 2 + (AnchorZ - EndZ) ^ 2)
        End Function
        Public Sub SetAngle()
            ' Uses only the horizontal offset and the current Ltotal, so Ltotal should match the
            ' coordinates, for example after CalcLtotal. An offset of 3 with Ltotal 5 gives
            ' acos(0.6), which is 53.13 degrees after conversion and rounding. The result lies
            ' between 0 and 180 degrees whatever the sign of the vertical offset.
            Angle = Math.Acos((AnchorX - EndX) / Ltotal)
            Angle *= (180 / Math.PI)
            Angle = Math.Round(Angle, 2)

        End Sub

    End Class


End Module
