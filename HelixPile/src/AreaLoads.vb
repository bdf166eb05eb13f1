Imports System.Xml

Module AreaLoads

    'THIS CLASS IS USED IN A LIST, AND CONTAINS THE LOAD INFO FOR ONE STAGE
    Public Class StageAreaLoadParameters
        ''' <summary>
        ''' An inactive stage makes AreaLoad.GetPressure return 0 for that stage, whatever Pressure
        ''' holds.
        ''' </summary>
        Public IsActive As Boolean

        Public Pressure As Double 'LOAD USED IN THIS STAGE - PAY ATTENTION NON BIO

        ''' <summary>
        ''' Writes the "q" and "IsActive" child elements that ReadFromXML reads back. Booleans and
        ''' doubles are written as their default string forms.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String)
            w.WriteStartElement("StageLoad")
            w.WriteAttributeString("Id", ID)
            w.WriteElementString("q", Pressure)
            w.WriteElementString("IsActive", IsActive)
            w.WriteEndElement()
        End Sub

        Public Function Clone() As StageAreaLoadParameters
            Return New StageAreaLoadParameters() With {.IsActive = IsActive, .Pressure = Pressure}
        End Function

        ''' <summary>
        ''' Points the caller's variable at a new object instead of filling the one it held. When
        ''' called on a list element, VB writes the new object back into that slot.
        ''' </summary>
        Public Sub Copy(ByRef S2 As StageAreaLoadParameters)
            S2 = New StageAreaLoadParameters
            S2.IsActive = IsActive
            S2.Pressure = Pressure
        End Sub

        ''' <summary>
        ''' Child elements with other names are ignored. A missing "q" or "IsActive" element leaves
        ''' that field as it was.
        ''' </summary>
        Public Sub ReadFromXML(ByRef x2 As XmlNode)
            For Each xn As XmlNode In x2.ChildNodes
                Select Case xn.LocalName
                    Case "q"
                        Pressure = xn.InnerText
                    Case "IsActive"
                        IsActive = xn.InnerText

                End Select
            Next

        End Sub

        ''' <summary>
        ''' Scales Pressure by u.SectionModulus. When rounding is asked for, u.o is passed to
        ''' Math.Round as the number of decimal places.
        ''' </summary>
        Public Sub ModifyUnits(ByRef u As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            Pressure *= u.SectionModulus
            If DoRound = True Then
                Pressure = Math.Round(Pressure, u.o)
            End If

        End Sub


    End Class

    ''' <summary>
    ''' One area load with a list of stage parameters, a load category (Type) and an outline
    ''' (Surface). The outline is used unless the load covers the whole footing (IsFullAreaLoad).
    ''' When IsSameAllStages is set, stage 0 supplies the pressure for every active stage.
    ''' </summary>
    Public Class AreaLoad
        Public Name As String
        Public IsPermanent As Boolean 'NON PERM MEANS UNFAVORABLE AND FAV IN 4 COMBINATIONS
        Public Type As Integer 'REFER TO A CASE IN THE SOIL CASE OBJECT
        Public LoadIsULT As Boolean
        Public IsSameAllStages As Boolean
        Public Stages As List(Of StageAreaLoadParameters) = New List(Of StageAreaLoadParameters)
        Public IsFullAreaLoad As Boolean
        Public Surface As SurfaceLineModule.SurfaceLine = New SurfaceLineModule.SurfaceLine
        Public LoadIsNormal As Boolean = True
        Public LoadVector As SlabReinforcement.SlabPoint = New SlabReinforcement.SlabPoint
        Public Direction As Integer 'Direction of the linear loads (if for seismic, pressure loads is X or Y direction)

        ''' <summary>
        ''' Starts with exactly one active stage, so indexing stage 0 in GetPressure is safe on a
        ''' new load.
        ''' </summary>
        Public Sub New()
            Name = ""
            IsSameAllStages = True
            Stages.Add(New StageAreaLoadParameters)
            Stages(0).IsActive = True
            IsFullAreaLoad = True
            Surface.MyName = ""
            LoadIsNormal = True
        End Sub
        ''' <summary>
        ''' Adds NumStages + 1 stages, all active, because the loop includes both ends. For example,
        ''' NumStages 2 gives three stages.
        ''' </summary>
        Public Sub New(ByVal NumStages As Integer)
            Name = ""
            IsSameAllStages = True
            For i As Integer = 0 To NumStages
                Me.Stages.Add(New StageAreaLoadParameters)
                Me.Stages(i).IsActive = True
            Next
            IsFullAreaLoad = True
            Surface.MyName = ""
        End Sub

        ''' <summary>
        ''' Deep copy: stages are copied one by one, and Surface and LoadVector get their own
        ''' copies.
        ''' </summary>
        Public Function Clone() As AreaLoad
            Dim AL As New AreaLoad
            AL.Name = Me.Name
            AL.Direction = Me.Direction
            AL.IsPermanent = Me.IsPermanent
            AL.LoadIsULT = Me.LoadIsULT
            AL.IsSameAllStages = Me.IsSameAllStages
            AL.IsFullAreaLoad = Me.IsFullAreaLoad
            AL.Type = Me.Type
            AL.LoadIsNormal = Me.LoadIsNormal

            ' The constructor already added one default stage, so the list is cleared first.
            ' Otherwise the clone would have one stage more than the original.
            AL.Stages.Clear()
            For Each s In Me.Stages
                Dim SLoad As StageAreaLoadParameters = New StageAreaLoadParameters
                ' SLoad is passed ByRef and replaced by the new copy, so the object created on the
                ' line above is discarded.
                s.Copy(SLoad)
                AL.Stages.Add(SLoad)
            Next

            ' Copies this Surface into AL.Surface through SurfaceLine's own Copy.
            Me.Surface.Copy(Me.Surface, AL.Surface)
            AL.LoadVector = Me.LoadVector.Clone
            Return AL
        End Function

        Public Sub Copy(ByRef L2 As AreaLoad)
            L2 = Clone()
        End Sub

        ''' <summary>
        ''' Appends a stage and then overwrites it with a copy of the stage before it, so the new
        ''' stage inherits the previous pressure and active flag. Only when the list was empty does
        ''' the new stage keep its NaN pressure.
        ''' </summary>
        Public Sub AddStage()
            Me.Stages.Add(New StageAreaLoadParameters With {.IsActive = True, .Pressure = System.Double.NaN})

            If Me.Stages.Count > 1 Then
                Dim i1 As Integer = Me.Stages.Count - 2
                Dim i2 As Integer = i1 + 1
                ' CopyStage replaces the element at i2 (the new stage) with a fresh copy of the
                ' stage at i1.
                Me.CopyStage(i1, i2)
            End If

        End Sub

        Public Sub DeleteStage(ByRef a As Integer)
            ' Never removes the last remaining stage. The index is not range-checked here.
            If Me.Stages.Count > 1 Then Me.Stages.RemoveAt(a)
        End Sub

        ''' <summary>
        ''' Because List's indexer is passed ByRef, VB writes the object created by Copy back into
        ''' Stages(b).
        ''' </summary>
        Public Sub CopyStage(ByRef a As Integer, ByRef b As Integer)
            Me.Stages(a).Copy(Me.Stages(b))
        End Sub

        ''' <summary>
        ''' Clamps StageNum to the last stage. For example, with three stages, StageNum 5 reads
        ''' stage 2. If that stage is inactive the result is 0. Otherwise stage 0's pressure is used
        ''' when IsSameAllStages is set, and the clamped stage's pressure when it is not. An empty
        ''' list gives 0.
        ''' </summary>
        Public Function GetPressure(ByRef StageNum As Integer) As Double
            If Me.Stages.Count = 0 Then Return 0

            Dim ISelf As Integer = Math.Min(Me.Stages.Count - 1, StageNum)
            If Me.Stages(ISelf).IsActive = False Then Return 0

            If Me.IsSameAllStages = True Then
                ISelf = 0
            End If
            Return Me.Stages(ISelf).Pressure
        End Function

        ''' <summary>
        ''' Applies the factor chosen by CalculateStageLoad to the stage pressure, always using the
        ''' first case of the soil model.
        ''' </summary>
        Public Function ReturnDesignPressure(ByRef StageNum As Integer, ByRef SoilModel As SoilCodeDefaults.SoilCodeSet, ByRef ULSSLS As Integer) As Double
            Dim q As Double = Me.GetPressure(StageNum)
            q = Me.CalculateStageLoad(q, SoilModel.Cases(0), ULSSLS)
            Return q
        End Function

        ''' <summary>
        ''' Uses the same clamping as GetPressure, so a stage number beyond the list reports the
        ''' last stage's flag.
        ''' </summary>
        Public Function IsActive(ByRef StageNum As Integer) As Boolean
            If Me.Stages.Count = 0 Then Return False

            Dim ISelf As Integer = Math.Min(Me.Stages.Count - 1, StageNum)
            Return Me.Stages(ISelf).IsActive
        End Function

        ''' <summary>
        ''' Writes the load's scalar fields, then "LoadVector", "BoundLine" and one "StageLoad" per
        ''' stage. Stages get Ids 0, 1, 2 in list order. ReadFromXML matches all of these element
        ''' names.
        ''' </summary>
        Public Sub WriteToXml(ByRef Writer As Xml.XmlWriter, ByRef ID As String)
            Writer.WriteStartElement("Load")
            Writer.WriteAttributeString("Id", ID)

            Writer.WriteElementString("Name", Me.Name)
            Writer.WriteElementString("IsPermanent", Me.IsPermanent)
            Writer.WriteElementString("IsFullAreaLoad", Me.IsFullAreaLoad)
            Writer.WriteElementString("Direction", Me.Direction)
            Writer.WriteElementString("Type", Me.Type)

            Writer.WriteElementString("LoadIsULT", Me.LoadIsULT)
            Writer.WriteElementString("IsSameAllStages", Me.IsSameAllStages)
            Writer.WriteElementString("LoadIsNormal", Me.LoadIsNormal)


            Me.LoadVector.WriteXML(Writer, "ID", "LoadVector")
            Me.Surface.WriteToXML(Writer, "ID", "BoundLine")

            Dim i As Integer = -1
            For Each s In Me.Stages
                i += 1
                ' The integer counter is converted to a string for the ByRef Id parameter.
                s.WriteToXML(Writer, i)
            Next

            Writer.WriteEndElement()

        End Sub

        ''' <summary>
        ''' Clears Stages first, so the stages come only from "StageLoad" elements. A node with none
        ''' leaves an empty list, for which GetPressure returns 0 and IsActive returns False.
        ''' </summary>
        Public Sub ReadFromXML(ByRef x2 As XmlNode)
            Me.Stages.Clear()

            For Each xn As XmlNode In x2.ChildNodes
                Select Case xn.LocalName
                    Case "Name"
                        Me.Name = xn.InnerText
                    Case "IsPermanent"
                        Me.IsPermanent = xn.InnerText
                    Case "IsFullAreaLoad"
                        Me.IsFullAreaLoad = xn.InnerText
                    Case "Direction"
                        Me.Direction = xn.InnerText
                    Case "Type"
                        Me.Type = xn.InnerText
                    Case "LoadIsULT"
                        Me.LoadIsULT = xn.InnerText
                    Case "IsSameAllStages"
                        Me.IsSameAllStages = xn.InnerText
                    Case "BoundLine"
                        ' A new SurfaceLine is created before reading, so no old outline points
                        ' are left in it. LoadVector, by contrast, is read into the existing
                        ' object.
                        Me.Surface = New SurfaceLineModule.SurfaceLine()
                        Me.Surface.ReadFromXML(xn)
                    Case "StageLoad"
                        Dim s As New StageAreaLoadParameters
                        s.ReadFromXML(xn)
                        Me.Stages.Add(s)
                    Case "LoadIsNormal"
                        Me.LoadIsNormal = xn.InnerText
                    Case "LoadVector"
                        Me.LoadVector.ReadFromXML(xn)

                End Select
            Next
        End Sub

        ''' <summary>
        ''' Gets the perimeter from GetPerimeterPTS and passes it to Region_Area.
        ''' </summary>
        Public Function GetArea(ByRef F1 As FootingModule.Footing)
            Dim X() As Double
            Dim Y() As Double
            Me.GetPerimeterPTS(X, Y, F1)
            Return Region_Area(X, Y, True)

        End Function

        ''' <summary>
        ''' A full-area load takes the footing's own perimeter from GeneratePathPTS. Otherwise the
        ''' Surface points are moved by the footing centre and rotated about it by THETA, converted
        ''' from degrees to radians. With no Surface points, x and y are left as Nothing.
        ''' </summary>
        Public Sub GetPerimeterPTS(ByRef x() As Double, ByRef y() As Double, ByRef F As FootingModule.Footing)
            If Me.IsFullAreaLoad = True Then
                F.GeneratePathPTS(x, y, True, False)
            Else
                x = Nothing
                y = Nothing
                Dim UB As Integer = Me.Surface.Points.GetUpperBound(0)
                ' GetUpperBound returns −1 for an empty array, which is the case caught here.
                If UB < 0 Then Exit Sub

                ReDim x(UB)
                ReDim y(UB)
                For i = 0 To UB
                    x(i) = Me.Surface.Points(i).X
                    y(i) = Me.Surface.Points(i).Y
                Next
                Move_Coordinates(x, y, F.CenterX, F.CenterY)
                Rotate_CoordinatesMult(x, y, F.CenterX, F.CenterY, ToRadians(F.THETA))
            End If
        End Sub

        ''' <summary>
        ''' Looks up a pair of factors (maximum and minimum) for this load's Type, then multiplies q
        ''' by one of them. It uses the basic F_LP / F_LV pairs when extended definitions are off,
        ''' and the per-type FS_* pairs when they are on.
        ''' </summary>
        Public Function CalculateStageLoad(ByRef q As Double, ByRef SoilLoadModel As SoilCodeDefaults.SoilCodeCase, ByRef SLSULSPositive As Integer) As Double
            Dim MaxLoadVal As Double = System.Double.NaN
            Dim MinLoadVal As Double = System.Double.NaN

            If SoilLoadModel.UseExtendedAASHTOdefinitions = False Then
                'ASD PROCEDURE..............AS OF NOW ONLY THE FS OF THE MAIN LOAD IS CONSIDERED, IN ASD
                'MODIFY IT TO INCLUDE ALSO OTHER LOADS
                'BOTH PRESSURE AND FS ARE CONSIDERED AS POSITIVE DOWNWARD
                Select Case Type
                    Case 0
                        'DEAD LOAD
                        MaxLoadVal = SoilLoadModel.F_LP
                        MinLoadVal = SoilLoadModel.F_LPfavor
                    Case 1 'LIVE LOAD
                        MaxLoadVal = SoilLoadModel.F_LV
                        MinLoadVal = SoilLoadModel.F_LVfavor
                    Case 2 'SEISMIC
                        MaxLoadVal = SoilLoadModel.F_EQ
                        ' In the basic table the seismic minimum is fixed at 0, so a seismic load
                        ' takes a factor of 0 whenever the minimum side is chosen.
                        MinLoadVal = 0
                    Case 3 'CR
                        MaxLoadVal = SoilLoadModel.F_LP
                        MinLoadVal = SoilLoadModel.F_LPfavor
                    Case 4 'DW
                        MaxLoadVal = SoilLoadModel.F_LP
                        MinLoadVal = SoilLoadModel.F_LPfavor
                    Case 5 'DDRAG
                        MaxLoadVal = SoilLoadModel.F_LP
                        MinLoadVal = SoilLoadModel.F_LPfavor
                    Case 6 'EH
                        MaxLoadVal = SoilLoadModel.F_LP
                        MinLoadVal = SoilLoadModel.F_LPfavor
                    Case 7 'EL
                        MaxLoadVal = SoilLoadModel.F_LP
                        MinLoadVal = SoilLoadModel.F_LPfavor
                    Case 8 'ES
                        MaxLoadVal = SoilLoadModel.F_LP
                        MinLoadVal = SoilLoadModel.F_LPfavor
                    Case 9 'EV
                        MaxLoadVal = SoilLoadModel.F_LP
                        MinLoadVal = SoilLoadModel.F_LPfavor
                    Case 10 'PS
                        MaxLoadVal = SoilLoadModel.F_LP
                        MinLoadVal = SoilLoadModel.F_LPfavor
                    Case 11 'SH
                        MaxLoadVal = SoilLoadModel.F_LP
                        MinLoadVal = SoilLoadModel.F_LPfavor
                    Case 12 'BR
                        MaxLoadVal = SoilLoadModel.F_LV
                        MinLoadVal = SoilLoadModel.F_LVfavor
                    Case 13 'CE
                        MaxLoadVal = SoilLoadModel.F_LV
                        MinLoadVal = SoilLoadModel.F_LVfavor
                    Case 14 'CT
                        MaxLoadVal = SoilLoadModel.F_LV
                        MinLoadVal = SoilLoadModel.F_LVfavor
                    Case 15 'CV
                        MaxLoadVal = SoilLoadModel.F_LV
                        MinLoadVal = SoilLoadModel.F_LVfavor
                    Case 16 'FR
                        MaxLoadVal = SoilLoadModel.F_LV
                        MinLoadVal = SoilLoadModel.F_LVfavor
                    Case 17 'LF
                        MaxLoadVal = SoilLoadModel.F_LV
                        MinLoadVal = SoilLoadModel.F_LVfavor
                    Case 18 'IM
                        MaxLoadVal = SoilLoadModel.F_LV
                        MinLoadVal = SoilLoadModel.F_LVfavor
                    Case 19 'LS
                        MaxLoadVal = SoilLoadModel.F_LV
                        MinLoadVal = SoilLoadModel.F_LVfavor
                    Case 20 'LU
                        MaxLoadVal = SoilLoadModel.F_LV
                        MinLoadVal = SoilLoadModel.F_LVfavor
                    Case 21 'SE
                        MaxLoadVal = SoilLoadModel.F_LV
                        MinLoadVal = SoilLoadModel.F_LVfavor
                    Case 22 'TG
                        MaxLoadVal = SoilLoadModel.F_LV
                        MinLoadVal = SoilLoadModel.F_LVfavor
                    Case 23 'TU
                        MaxLoadVal = SoilLoadModel.F_LV
                        MinLoadVal = SoilLoadModel.F_LVfavor
                    Case 24 'WA
                        MaxLoadVal = SoilLoadModel.F_LV
                        MinLoadVal = SoilLoadModel.F_LVfavor
                    Case 25 'WL
                        MaxLoadVal = SoilLoadModel.F_LV
                        MinLoadVal = SoilLoadModel.F_LVfavor
                    Case 26 'WS
                        MaxLoadVal = SoilLoadModel.F_LV
                        MinLoadVal = SoilLoadModel.F_LVfavor
                End Select

            Else
                Select Case Type
                    Case 0
                        'DEAD LOAD
                        MaxLoadVal = SoilLoadModel.FS_DeadLoad.ValMax
                        MinLoadVal = SoilLoadModel.FS_DeadLoad.ValMin
                    Case 1 'LIVE LOAD
                        MaxLoadVal = SoilLoadModel.FS_LiveLoad.ValMax
                        MinLoadVal = SoilLoadModel.FS_LiveLoad.ValMin
                    Case 2 'SEISMIC
                        MaxLoadVal = SoilLoadModel.FS_EQ.ValMax
                        MinLoadVal = SoilLoadModel.FS_EQ.ValMin
                    Case 3 'CR
                        MaxLoadVal = SoilLoadModel.FS_CR.ValMax
                        MinLoadVal = SoilLoadModel.FS_CR.ValMin
                    Case 4 'DW
                        MaxLoadVal = SoilLoadModel.FS_DW.ValMax
                        MinLoadVal = SoilLoadModel.FS_DW.ValMin
                    Case 5 'DDRAG
                        MaxLoadVal = SoilLoadModel.FS_DDRAG.ValMax
                        MinLoadVal = SoilLoadModel.FS_DDRAG.ValMin
                    Case 6 'EH
                        MaxLoadVal = SoilLoadModel.FS_EH.ValMax
                        MinLoadVal = SoilLoadModel.FS_EH.ValMin
                    Case 7 'EL
                        MaxLoadVal = SoilLoadModel.FS_EL.ValMax
                        MinLoadVal = SoilLoadModel.FS_EL.ValMin
                    Case 8 'ES
                        MaxLoadVal = SoilLoadModel.FS_ES.ValMax
                        MinLoadVal = SoilLoadModel.FS_ES.ValMin
                    Case 9 'EV
                        MaxLoadVal = SoilLoadModel.FS_EV.ValMax
                        MinLoadVal = SoilLoadModel.FS_EV.ValMin
                    Case 10 'PS
                        MaxLoadVal = SoilLoadModel.FS_PS.ValMax
                        MinLoadVal = SoilLoadModel.FS_PS.ValMin
                    Case 11 'SH
                        MaxLoadVal = SoilLoadModel.FS_SH.ValMax
                        MinLoadVal = SoilLoadModel.FS_SH.ValMin
                    Case 12 'BR
                        MaxLoadVal = SoilLoadModel.FS_BR.ValMax
                        MinLoadVal = SoilLoadModel.FS_BR.ValMin
                    Case 13 'CE
                        MaxLoadVal = SoilLoadModel.FS_CE.ValMax
                        MinLoadVal = SoilLoadModel.FS_CE.ValMin
                    Case 14 'CT
                        MaxLoadVal = SoilLoadModel.FS_CT.ValMax
                        MinLoadVal = SoilLoadModel.FS_CT.ValMin
                    Case 15 'CV
                        MaxLoadVal = SoilLoadModel.FS_CV.ValMax
                        MinLoadVal = SoilLoadModel.FS_CV.ValMin
                    Case 16 'FR
                        MaxLoadVal = SoilLoadModel.FS_FR.ValMax
                        MinLoadVal = SoilLoadModel.FS_FR.ValMin
                    Case 17 'LF
                        MaxLoadVal = SoilLoadModel.FS_Other.ValMax
                        MinLoadVal = SoilLoadModel.FS_Other.ValMin
                    Case 18 'IM
                        MaxLoadVal = SoilLoadModel.FS_IM.ValMax
                        MinLoadVal = SoilLoadModel.FS_IM.ValMin
                    Case 19 'LS
                        MaxLoadVal = SoilLoadModel.FS_LS.ValMax
                        MinLoadVal = SoilLoadModel.FS_LS.ValMin
                    Case 20 'LU
                        MaxLoadVal = SoilLoadModel.F_LV
                        MinLoadVal = SoilLoadModel.F_LVfavor
                    Case 21 'SE
                        MaxLoadVal = SoilLoadModel.FS_SE.ValMax
                        MinLoadVal = SoilLoadModel.FS_SE.ValMin
                    Case 22 'TG
                        MaxLoadVal = SoilLoadModel.FS_TG.ValMax
                        MinLoadVal = SoilLoadModel.FS_TG.ValMin
                    Case 23 'TU
                        MaxLoadVal = SoilLoadModel.FS_TU.ValMax
                        MinLoadVal = SoilLoadModel.FS_TU.ValMin
                    Case 24 'WA
                        MaxLoadVal = SoilLoadModel.FS_WA.ValMax
                        MinLoadVal = SoilLoadModel.FS_WA.ValMin
                    Case 25 'WL
                        MaxLoadVal = SoilLoadModel.FS_WL.ValMax
                        MinLoadVal = SoilLoadModel.FS_WL.ValMin
                    Case 26 'WS
                        MaxLoadVal = SoilLoadModel.FS_WS.ValMax
                        MinLoadVal = SoilLoadModel.FS_WS.ValMin
                End Select

            End If

            ' With SLSULSPositive > 0, a non-negative q takes the maximum factor and a negative q
            ' the minimum. Otherwise this is reversed. For example, q = 10 with max 1.35 and min
            ' 1.0 gives 13.5 when positive and 10 when not. A Type outside 0–26 leaves both
            ' factors NaN, so the result is NaN.
            Dim ThisFS As Double = System.Double.NaN
            If SLSULSPositive > 0 Then
                If q >= 0 Then
                    ThisFS = MaxLoadVal
                Else
                    ThisFS = MinLoadVal
                End If
            Else
                If q >= 0 Then
                    ThisFS = MinLoadVal
                Else
                    ThisFS = MaxLoadVal
                End If
            End If
            Return q * ThisFS
        End Function

        ''' <summary>
        ''' Converts every stage's pressure and the outline with the same conversion and rounding
        ''' options.
        ''' </summary>
        Public Sub ModifyUnits(ByRef u As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            For Each sl In Me.Stages
                sl.ModifyUnits(u, DoRound)
            Next
            Me.Surface.ModifyUnits(u, DoRound)
        End Sub

        ''' <summary>
        ''' Sets the stage count to TargetNumOfStages + 1, so the target is the highest stage index.
        ''' For example, five stages with a target of 2 loses stages 4 and 3, removed from the end.
        ''' New stages are added through AddStage, each copying the stage before it. Loads with
        ''' IsSameAllStages are left untouched.
        ''' </summary>
        Public Sub AdjustForNumberOfStages(ByRef TargetNumOfStages As Integer)
            If Me.IsSameAllStages = True Then Exit Sub
            Dim CurStages As Integer = Me.Stages.Count - 1
            If CurStages > TargetNumOfStages Then
                ' Removing from the highest index down keeps the lower indices valid while the
                ' list shrinks.
                For i = CurStages To TargetNumOfStages + 1 Step -1
                    Me.Stages.RemoveAt(i)
                Next
            ElseIf CurStages < TargetNumOfStages Then
                For i = CurStages + 1 To TargetNumOfStages
                    Me.AddStage()
                Next
            End If
        End Sub

    End Class

End Module
