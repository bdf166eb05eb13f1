''' <summary>
''' Models strip surcharges and turns them, and line loads, into lateral surcharge pressures on a
''' wall solver's soil springs. A Surcharge is a strip from X1 to X2 with base elevations and a list
''' of per-stage SurchargeStageParameters holding end loads, stage elevations and an active flag;
''' its Get functions clamp a stage index to the last stage in the list, and it can be copied,
''' scaled, moved and saved to XML. StripSurcharges_ApplyFromVerticalStressAndKa picks one of four
''' routes (CIRIA, two-way, one-direction, elastic) by ld and its flags. Each route builds left and
''' right vertical stress totals and increments at the node elevations SB.RES.EL.
''' Surcharge_ApplySVE_toQ then multiplies these by Ka, Ko or a Ka-Ko blend per spring and adds the
''' results into SB.SurchargeK and SB.SurchargeL for the stage, so effects accumulate over calls.
''' </summary>
Module SurchargeCalculations
    Public Const ZeroValue As Integer = 0
    Public Const OneValue As Integer = 1
    Public Const TwoValue As Integer = 2
    Public Const ThreeValue As Integer = 3
    Public Const FourValue As Integer = 4

    ''' <summary>
    ''' Runs once per stage; with an empty Stages list the loop body never runs.
    ''' </summary>
    Public Sub Swap_Surcharge_Points(ByRef a As Surcharge)
        Dim stage As Integer
        For stage = 0 To a.Stages.Count - 1
            GeometryHelpers.SwapValues(a.GetX(0), a.GetX(1))
            GeometryHelpers.SwapValues(a.GetZ(0, stage), a.GetZ(1, stage))
            GeometryHelpers.SwapValues(a.GetStageX(0, stage), a.GetStageX(1, stage))
            GeometryHelpers.SwapValues(a.GetStageZ(0, stage), a.GetStageZ(1, stage))
        Next
    End Sub

    ''' <summary>
    ''' One strip load. X1 and X2 are its ends. Z1 and Z2 are base elevations used when no stages
    ''' exist. Stages carries the per-stage loads and elevations.
    ''' </summary>
    Public Class Surcharge
        Public Name As String

        'Coordinates
        Public X1, X2, Z1, Z2 As Double

        'Loads
        Public L1, L2 As Double   'Lateral extent of load

        Public ExtraParameters As New PathDetection.PathShape(0, 0, 0, 0)

        Public IsPermanent As Boolean
        Public Type As Integer
        Public LoadIsULT As Boolean
        Public IsSameAllStages As Boolean
        Public LoadIsRelativeToPile As Boolean
        Public WallIndex As Integer

        ''' <summary>
        ''' Index i holds stage i. The Get functions read Stages(Min(stage, Count - 1)), so stages
        ''' past the end reuse the last entry.
        ''' </summary>
        Public Stages As New List(Of SurchargeStageParameters)

        'Boundary Conditions
        Public IsOnWall As Boolean
        Public KeepBehindWall As Boolean
        Public TopElevation As Double  'Cut off elevation
        Public CutOffAboveElevation As Boolean
        Public IsSurface As Boolean  'Is a surface or Strip load
        Public IsElastic As Boolean
        Public IsEnabled As Boolean = True
        Public IsFieldSurcharge As Boolean
        Public ActiveIndices As List(Of Integer)
        Public StageStart As Integer = 0
        Public StageEnd As Integer = 1

        ''' <summary>
        ''' The new instance is filled by Copy, so Clone carries exactly the fields Copy transfers,
        ''' with its own stage objects.
        ''' </summary>
        Public Function Clone() As Surcharge
            Clone = New Surcharge
            Copy(Clone)
        End Function

        ''' <summary>
        ''' J = 0 sets X1; any other J sets X2.
        ''' </summary>
        Public Sub SetX(ByRef J As Integer, ByRef valX As Double)
            If J = 0 Then
                X1 = valX
            Else
                X2 = valX
            End If
        End Sub
        ''' <summary>
        ''' Sets the stage elevation, not the base Z1/Z2. The stage must already exist, or the List
        ''' indexer throws.
        ''' </summary>
        Public Sub SetZ(ByRef J As Integer, ByRef valZ As Double, ByRef Stage As Integer)
            If J = 0 Then
                Stages(Stage).Z1 = valZ
            Else
                Stages(Stage).Z2 = valZ
            End If
        End Sub
        Public Sub SetActive(ByRef Stage As Integer, Optional doActivate As Boolean = True)
            Stages(Stage).IsActive = doActivate
        End Sub

        ''' <summary>
        ''' Copies scalar fields and deep-copies each stage into new SurchargeStageParameters, so
        ''' later edits to the copy's stages do not reach this object. If S2 is Nothing, a new
        ''' instance is created and, through ByRef, handed back to the caller. Fields not assigned
        ''' here, such as TopElevation, CutOffAboveElevation, IsElastic, IsEnabled, ActiveIndices
        ''' and StageStart/StageEnd, keep S2's existing values.
        ''' </summary>
        Public Sub Copy(ByRef S2 As Surcharge)
            If S2 Is Nothing Then S2 = New Surcharge

            S2.Name = Name
            S2.X1 = Me.X1
            S2.X2 = Me.X2
            S2.Z1 = Me.Z1
            S2.Z2 = Me.Z2
            S2.L1 = Me.L1
            S2.L2 = Me.L2
            S2.IsPermanent = IsPermanent
            S2.Type = Type
            S2.LoadIsRelativeToPile = LoadIsRelativeToPile
            S2.LoadIsULT = LoadIsULT
            S2.IsSameAllStages = IsSameAllStages
            S2.WallIndex = WallIndex
            S2.IsFieldSurcharge = IsFieldSurcharge

            S2.IsPermanent = IsPermanent
            S2.IsSurface = IsSurface
            S2.IsOnWall = IsOnWall

            ' Clearing first leaves S2 with exactly as many stages as this surcharge.
            S2.Stages.Clear()
            For i = 0 To Stages.Count - 1
                Dim S As New SurchargeStageParameters
                Stages(i).Copy(S)
                S2.Stages.Add(S)
            Next
        End Sub
        ''' <summary>
        ''' A stage past the end reads the last stage. With no stages at all, the surcharge counts
        ''' as active. Example: with 3 stages, IsActive(5) returns Stages(2).IsActive.
        ''' </summary>
        Public Function IsActive(ByRef Stage As Integer) As Boolean
            Dim newStage As Integer = Math.Min(Stage, Stages.Count - 1)
            If newStage < 0 Then
                Return True
            End If
            Return Stages(newStage).IsActive
        End Function

        'Return Get Property
        Public Function GetX(ByRef J As Integer) As Double
            ' J = 0 returns X1 and any other value returns X2; X has no per-stage value.
            Dim grr As Integer = J
            Select Case grr
                Case 0
                    Return X1
                Case Else
                    Return X2
            End Select
        End Function
        ''' <summary>
        ''' Returns the elevation of end J at the clamped stage, or base Z1/Z2 when there are no
        ''' stages. For J other than 0 or 1, no branch sets the result, so it returns 0.
        ''' </summary>
        Public Function GetZ(ByRef J As Integer, Stage As Integer) As Double
            Dim newStage As Integer = Math.Min(Stage, Stages.Count - 1)
            Dim grr As Integer = J
            Select Case grr
                Case 0
                    If newStage < 0 Then
                        GetZ = Z1
                    Else
                        Return Stages(newStage).Z1
                    End If
                Case 1
                    If newStage < 0 Then
                        GetZ = Z2
                    Else
                        Return Stages(newStage).Z2
                    End If
            End Select
        End Function
        ''' <summary>
        ''' Horizontal load at end J (qX1/qX2) for the clamped stage. It returns 0 when there are no
        ''' stages or J is not 0 or 1.
        ''' </summary>
        Public Function GetStageX(ByRef J As Integer, ByRef Stage As Integer) As Double
            Dim newStage As Integer = Math.Min(Stage, Stages.Count - 1)
            If newStage < 0 Then
                Return 0
            Else
                Dim grr As Integer = J
                Select Case grr
                    Case 0
                        Return Stages(newStage).qX1
                    Case 1
                        Return Stages(newStage).qX2
                End Select
            End If
        End Function
        ''' <summary>
        ''' Vertical load at end J (qZ1/qZ2) for the clamped stage, with the same 0 fallbacks as
        ''' GetStageX. The vertical stress routines below read their strip intensities from here.
        ''' </summary>
        Public Function GetStageZ(ByRef J As Integer, ByRef Stage As Integer) As Double
            Dim newStage As Integer = Math.Min(Stage, Stages.Count - 1)
            If newStage < 0 Then
                Return 0
            Else
                Dim grr As Integer = J
                Select Case grr
                    Case 0
                        Return Stages(newStage).qZ1
                    Case 1
                        Return Stages(newStage).qZ2
                End Select
            End If
        End Function

        ''' <summary>
        ''' Numbers and Booleans are written through implicit string conversion. IsSameAllStages
        ''' goes under "SameAllStages" and CutOffAboveElevation under "CutOff"; ReadFromXML expects
        ''' the same names.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String)
            w.WriteStartElement("Surcharge")
            w.WriteAttributeString("ID", ID)

            w.WriteElementString("Name", Name)
            w.WriteElementString("Z1", Z1)
            w.WriteElementString("Z2", Z2)
            w.WriteElementString("X1", X1)
            w.WriteElementString("X2", X2)
            w.WriteElementString("L1", L1)
            w.WriteElementString("L2", L2)
            w.WriteElementString("WallIndex", WallIndex)
            w.WriteElementString("IsPermanent", IsPermanent)
            w.WriteElementString("Type", Type)
            w.WriteElementString("LoadIsULT", LoadIsULT)
            w.WriteElementString("SameAllStages", IsSameAllStages)
            w.WriteElementString("LoadIsRelativeToPile", LoadIsRelativeToPile)
            w.WriteElementString("IsOnWall", IsOnWall)
            w.WriteElementString("CutOff", CutOffAboveElevation)
            w.WriteElementString("IsSurface", IsSurface)
            w.WriteElementString("IsElastic", IsElastic)
            w.WriteElementString("IsFieldSurcharge", IsFieldSurcharge)

            ' nStages holds the highest stage index, not the count. Example: 3 stages write
            ' nStages 2 and SurchargeStage elements with IDs 0, 1 and 2.
            Dim STGCount As Integer = Stages.Count - 1
            w.WriteElementString("nStages", STGCount)
            For i = 0 To STGCount
                Stages(i).WriteToXML(w, i)
            Next
            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Starts with an empty stage list, then sets fields from child elements by local name
        ''' through implicit conversion of InnerText. A non-numeric or non-Boolean text raises a
        ''' cast error. Elements with unknown names are ignored, and fields with no element keep
        ''' their current values.
        ''' </summary>
        Public Sub ReadFromXML(ByRef XL As Xml.XmlNode)
            Stages.Clear()
            For Each xnode As Xml.XmlNode In XL.ChildNodes
                Select Case xnode.LocalName
                    Case "Name"
                        Name = xnode.InnerText
                    Case "Z1"
                        Z1 = xnode.InnerText
                    Case "Z2"
                        Z2 = xnode.InnerText
                    Case "X1"
                        X1 = xnode.InnerText
                    Case "X2"
                        X2 = xnode.InnerText
                    Case "L1"
                        L1 = xnode.InnerText
                    Case "L2"
                        L2 = xnode.InnerText
                    Case "WallIndex"
                        WallIndex = xnode.InnerText
                    Case "IsPermanent"
                        IsPermanent = xnode.InnerText
                    Case "Type"
                        Type = xnode.InnerText
                    Case "LoadIsULT"
                        LoadIsULT = xnode.InnerText
                    Case "SameAllStages"
                        IsSameAllStages = xnode.InnerText
                    Case "LoadIsRelativeToPile"
                        LoadIsRelativeToPile = xnode.InnerText
                    Case "IsOnWall"
                        IsOnWall = xnode.InnerText
                    Case "CutOff"
                        CutOffAboveElevation = xnode.InnerText
                    Case "IsSurface"
                        IsSurface = xnode.InnerText
                    Case "IsElastic"
                        IsElastic = xnode.InnerText
                    Case "IsFieldSurcharge"
                        IsFieldSurcharge = xnode.InnerText
                    ' The stage count comes from the number of SurchargeStage elements read, not
                    ' from this value.
                    Case "nStages"
                        Dim STGCount As Integer = xnode.InnerText
                    ' Stages are appended in document order, so the stage index follows the
                    ' element order in the file, not the ID attribute.
                    Case "SurchargeStage"
                        Dim S As New SurchargeStageParameters
                        S.ReadFromXML(xnode)
                        Stages.Add(S)
                End Select
            Next
        End Sub
        ''' <summary>
        ''' Appends an independent copy of the last stage; the list must not be empty.
        ''' </summary>
        Public Sub AddStage()
            Dim OldStg As New SurchargeStageParameters
            Stages(Stages.Count - 1).Copy(OldStg)
            Stages.Add(OldStg)
        End Sub
        ''' <summary>
        ''' Overwrites the values of the existing stage object at Stg2 with those of stage Stg1;
        ''' both indices must exist.
        ''' </summary>
        Public Sub CopyStage(ByRef Stg1 As Integer, ByRef Stg2 As Integer)
            Stages(Stg1).Copy(Stages(Stg2))
        End Sub
        Public Sub CreateStages(ByRef nStages As Integer)

            'Internal points
            Dim SSP As New SurchargeStageParameters

            CreateStages(nStages, SSP)

        End Sub
        ''' <summary>
        ''' Creates nStages + 1 stages (indices 0 to nStages), each a separate copy of SSP. Example:
        ''' nStages 2 gives 3 stages.
        ''' </summary>
        Public Sub CreateStages(ByRef nStages As Integer, ByRef SSP As SurchargeStageParameters)

            Stages.Clear()
            For s = 0 To nStages
                Dim S2 As New SurchargeStageParameters
                SSP.Copy(S2)
                Stages.Add(S2)
            Next

        End Sub

        ''' <summary>
        ''' Discards every stage and creates nStages + 1 default stages, all inactive with zero
        ''' loads and elevations.
        ''' </summary>
        Public Sub RedimStages(ByVal nStages As Integer)
            Dim newStage As Integer
            'DO NOT REDIM PRESERVE OTHER INSTANCIATES THE WRONG WAY

            Stages.Clear()
            For newStage = 0 To nStages
                Stages.Add(New SurchargeStageParameters)
            Next
        End Sub
        ''' <summary>
        ''' Resizes toward nStages as the highest index, keeping existing stage objects where it can
        ''' instead of rebuilding them as RedimStages does. An empty list receives nStages + 1
        ''' default stages.
        ''' </summary>
        Public Sub RedimPreserveStages(ByRef nStages As Integer)
            Dim MyCount As Integer
            If Stages.Count = 0 Then
                For MyCount = 0 To nStages
                    Stages.Add(New SurchargeStageParameters)
                Next
            ElseIf Stages.Count - 1 > nStages Then
                For MyCount = Stages.Count - 1 To nStages Step -1
                    Call Stages.RemoveAt(MyCount)
                Next
            ElseIf Stages.Count - 1 < nStages Then
                For MyCount = Stages.Count - 1 To nStages
                    Stages.Add(New SurchargeStageParameters)
                    Stages(Stages.Count - 1).Copy(Stages(MyCount))
                Next
            End If
        End Sub

        ''' <summary>
        ''' Converts units in place. Every length (ends, base and stage elevations, L1, L2,
        ''' TopElevation) is multiplied by U.L, and every stage load by U.SectionModulus. Example:
        ''' X1 = 10 with U.L = 0.3048 becomes 3.048.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByVal DoRound As Boolean)
            Dim MyStage As Integer
            Dim nStages As Integer = Stages.Count - 1
            X1 *= U.L
            X2 *= U.L
            Z1 *= U.L
            Z2 *= U.L
            L1 *= U.L
            L2 *= U.L
            For MyStage = 0 To nStages
                Stages(MyStage).qX1 *= U.SectionModulus
                Stages(MyStage).qX2 *= U.SectionModulus
                Stages(MyStage).qZ1 *= U.SectionModulus
                Stages(MyStage).qZ2 *= U.SectionModulus
                Stages(MyStage).Z1 *= U.L
                Stages(MyStage).Z2 *= U.L
            Next MyStage
            TopElevation *= U.L

            ' Rounding runs after all scaling: loads to U.o decimals and lengths to U.h decimals.
            If DoRound Then
                For MyStage = 0 To nStages
                    Stages(MyStage).qX1 = Math.Round(Stages(MyStage).qX1, U.o)
                    Stages(MyStage).qX2 = Math.Round(Stages(MyStage).qX2, U.o)
                    Stages(MyStage).qZ1 = Math.Round(Stages(MyStage).qZ1, U.o)
                    Stages(MyStage).qZ2 = Math.Round(Stages(MyStage).qZ2, U.o)
                    Stages(MyStage).Z1 = Math.Round(Stages(MyStage).Z1, U.h)
                    Stages(MyStage).Z2 = Math.Round(Stages(MyStage).Z2, U.h)
                Next MyStage
                TopElevation = Math.Round(TopElevation, U.h)
                X1 = Math.Round(X1, U.h)
                X2 = Math.Round(X2, U.h)
                Z1 = Math.Round(Z1, U.h)
                Z2 = Math.Round(Z2, U.h)
                L1 = Math.Round(L1, U.h)
                L2 = Math.Round(L2, U.h)
            End If
        End Sub


        ''' <summary>
        ''' Reverses the strip's ends so each load value stays with its physical end. X1/X2 and each
        ''' stage's Z and q pairs are swapped. Base Z1/Z2 are left as they are.
        ''' </summary>
        Public Sub Swap_Surcharge_Points()
            Dim nStages As Integer = Stages.Count - 1
            GeometryHelpers.SwapValues(X1, X2)
            For MyStage = 0 To nStages
                GeometryHelpers.SwapValues(Stages(MyStage).Z1, Stages(MyStage).Z2)
                GeometryHelpers.SwapValues(Stages(MyStage).qX1, Stages(MyStage).qX2)
                GeometryHelpers.SwapValues(Stages(MyStage).qZ1, Stages(MyStage).qZ2)
            Next MyStage
        End Sub


        ''' <summary>
        ''' Applies the factor to every stage through the single-stage overload.
        ''' </summary>
        Public Sub MultiplyLoads(ByRef F As Double)
            Dim MyStage As Integer
            For MyStage = 0 To Stages.Count - 1
                MultiplyLoads(F, MyStage)
            Next MyStage
        End Sub
        ''' <summary>
        ''' Scales both horizontal and vertical loads of one stage; elevations are unchanged.
        ''' Example: F = 1.5 turns qZ1 = 20 into 30.
        ''' </summary>
        Public Sub MultiplyLoads(ByRef F As Double, ByRef MyStage As Integer)
            Stages(MyStage).qX1 *= F
            Stages(MyStage).qX2 *= F
            Stages(MyStage).qZ1 *= F
            Stages(MyStage).qZ2 *= F
        End Sub

        ''' <summary>
        ''' Shifts X always. The elevation shift of the base and every stage is skipped when dZ is
        ''' 0, because it would change nothing.
        ''' </summary>
        Public Sub Move(ByRef dX As Double, ByRef dZ As Double)
            Dim MyStage As Integer
            X1 += dX
            X2 += dX
            ' Returning here leaves the elevations untouched; only the X shift has been applied.
            If dZ = 0 Then Exit Sub
            Z1 += dZ
            Z2 += dZ
            For MyStage = 0 To Stages.Count - 1
                Stages(MyStage).Z1 += dZ
                Stages(MyStage).Z2 += dZ
            Next MyStage
        End Sub


    End Class

    ''' <summary>
    ''' State of a surcharge for one stage: whether it is active, vertical (qZ) and horizontal (qX)
    ''' loads at each end, and end elevations Z1/Z2. All values start at zero and IsActive starts
    ''' False.
    ''' </summary>
    Public Class SurchargeStageParameters
        Public IsActive As Boolean
        'Loads
        Public qZ1, qZ2, qX1, qX2 As Double
        'Coordinates
        Public Z1 As Double
        Public Z2 As Double
        Public Sub New()

        End Sub
        ''' <summary>
        ''' Copies every field. If S2 is Nothing, a new object is created and returned to the caller
        ''' through ByRef.
        ''' </summary>
        Public Sub Copy(ByRef S2 As SurchargeStageParameters)
            If S2 Is Nothing Then S2 = New SurchargeStageParameters
            S2.IsActive = IsActive
            S2.qX1 = qX1
            S2.qX2 = qX2
            S2.qZ1 = qZ1
            S2.qZ2 = qZ2
            S2.Z1 = Z1
            S2.Z2 = Z2
        End Sub
        ''' <summary>
        ''' ID is written as the element's attribute; Surcharge.WriteToXML passes the stage index.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef ID As String)
            w.WriteStartElement("SurchargeStage")
            w.WriteAttributeString("ID", ID)
            w.WriteElementString("IsActive", IsActive)
            w.WriteElementString("qZ1", qZ1)
            w.WriteElementString("qZ2", qZ2)
            w.WriteElementString("qX1", qX1)
            w.WriteElementString("qX2", qX2)
            w.WriteElementString("Z1", Z1)
            w.WriteElementString("Z2", Z2)
            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Values missing from the element keep their current values, so reading into a fresh
        ''' object leaves them at zero and False.
        ''' </summary>
        Public Sub ReadFromXML(ByRef XL As Xml.XmlNode)

            For Each xnode As Xml.XmlNode In XL.ChildNodes
                Select Case xnode.LocalName
                    Case "IsActive"
                        IsActive = xnode.InnerText
                    Case "qZ1"
                        qZ1 = xnode.InnerText
                    Case "qZ2"
                        qZ2 = xnode.InnerText
                    Case "qX1"
                        qX1 = xnode.InnerText
                    Case "qX2"
                        qX2 = xnode.InnerText
                    Case "Z1"
                        Z1 = xnode.InnerText
                    Case "Z2"
                        Z2 = xnode.InnerText
                End Select
            Next
        End Sub
    End Class

    ''' <summary>
    ''' Routes one strip surcharge for stage STG to a lateral-pressure method. The CIRIA route takes
    ''' precedence when ld matches its BinaryResources code. Otherwise, without clay spring
    ''' constants, IncludesOCR selects the two-way route and the rest take the one-direction route.
    ''' With clay spring constants set, the elastic route is used.
    ''' </summary>
    Public Sub StripSurcharges_ApplyFromVerticalStressAndKa(ByRef S As Surcharge _
                                , ByRef SB As WallAnalysis.WallSolver _
                                , ByRef WL As StageListHelpers.StageSettings _
                                , ByRef wv As SummaryTableBuilder.DesignSection _
                                , ByRef STG As Integer _
                                , ByVal BetaDeg As Double _
                                , ByRef k As Double _
                                , ByRef IncludesOCR As Boolean _
                                , ByRef kCH As Double _
                                , ByRef OCR_ As SoilCodeDefaults.SoilCodeSet _
                                , ByRef ClaySpringConstants As Boolean _
                                , ByRef BoringList As List(Of EarthPressure.SoilLayer2) _
                                , ByRef custloaddist As BoringHelpers.Boring _
                                , ByRef ld As Integer _
                                , ByRef DataPoints_SEGMENTWISE As WallAnalysis.RetainingWall _
                                , ByRef gi As CountryLookup.ProjectModel)

        'Apply the strip loads to the supports
        If ld = BinaryResources.GetInt(16) Then
            ' This branch ignores ClaySpringConstants and IncludesOCR; k is its only scale factor.
            Call StripSurcharge_CiriaSP95_1993_MEthod(STG _
                                         , SB _
                                         , wv _
                                         , WL _
                                         , S _
                                         , OCR_ _
                                         , BoringList _
                                         , k _
                                         , DataPoints_SEGMENTWISE _
                                         , gi)
            Exit Sub
        End If

        ' The excavation zone is included only when ld matches a second BinaryResources code, and
        ' only on the one-direction route.
        Dim IncludeExcavationZone As Boolean
        If ClaySpringConstants = False Then
            If IncludesOCR Then
                Call StripSurcharges_ApplyFromVerticalStressAndKaTwoWay(S _
                                              , SB _
                                              , WL _
                                              , wv _
                                              , STG _
                                              , BetaDeg _
                                              , k _
                                              , DataPoints_SEGMENTWISE)
                Exit Sub
            End If
            If ld = BinaryResources.GetInt(18) Then IncludeExcavationZone = True
            Call StripSurcharge_ApplyFromVerticalStressAndKaOneDirection(S, SB, WL, wv, STG, BetaDeg, k _
                                                         , kCH, OCR_ _
                                                         , DataPoints_SEGMENTWISE, IncludeExcavationZone, gi)
        Else
            ' The elastic route receives neither BetaDeg nor kCH.
            Call StripSurcharge_ElasticToVerticalThenKa(S, STG, SB, WL, k, wv, custloaddist, BoringList, OCR_, DataPoints_SEGMENTWISE, gi)
        End If

    End Sub

    ''' <summary>
    ''' Builds vertical stress from the strip on both sides of the wall across the whole surface
    ''' span. X1 is the first left-surface point and X2 is the last right-surface point. It then
    ''' trims the left arrays so totals and increments are offset by one node, and converts them to
    ''' lateral spring loads.
    ''' </summary>
    Public Sub StripSurcharges_ApplyFromVerticalStressAndKaTwoWay(ByRef a As Surcharge _
                                        , ByRef SB As WallAnalysis.WallSolver _
                                        , ByRef WL As StageListHelpers.StageSettings _
                                        , ByRef wv As SummaryTableBuilder.DesignSection _
                                        , ByRef STG As Integer _
                                        , ByVal BetaDeg As Double _
                                        , ByRef k As Double _
                                        , ByRef DataPoints_SEGMENTWISE As WallAnalysis.RetainingWall)
        'Made June 07, 2012

        Dim nOUT As Integer = SB.RES.EL.GetUpperBound(0)

        Dim SVL(nOUT) As Double
        Dim SVR(nOUT) As Double
        Dim SVLINc(nOUT) As Double
        Dim SVRINC(nOUT) As Double

        Dim X1 As Double = WL.LeftSurface(0).X
        Dim X2 As Double = WL.RightSurface(WL.RightSurface.GetUpperBound(0)).X
        ' The spread angle is measured from the horizontal: 90 - BetaDeg, then converted to
        ' radians. Example: BetaDeg 30 gives 60°, about 1.047 rad.
        Dim DistributionAngle As Double = 90 - BetaDeg
        DistributionAngle *= Math.PI / 180

        ' Arguments go by position: the angle fills the POSNEG slot and k fills LoadFactor.
        ' StripSurcharge_ApplyToVerticalStress passes them on to DistributeSurchargeAtXZ as its Di
        ' angle and its multiplier k.
        Call StripSurcharge_ApplyToVerticalStress(a, SB, WL, wv, STG, X1, X2, SVL, SVR, DistributionAngle, k)
        ' The increment arrays start as copies of the totals; the loops below then cut one node
        ' off each.
        GeometryHelpers.Array_Copy(SVL, SVLINc, -1)
        GeometryHelpers.Array_Copy(SVR, SVRINC, -1)

        'Remove the stripe from the top of the stratum
        Dim J As Integer
        For J = 1 To nOUT
            'Find the first J that touches the Stratum
            If SVL(J) <> 0 And SVL(J - 1) = 0 Then
                ' Only the left arrays are trimmed. Example: nonzero SVL at nodes 3 to 7 zeroes
                ' SVLINc(3) here and SVL(7) below, so totals cover nodes 3 to 6 and increments
                ' cover 4 to 7, the same one-node offset ApplyToSV produces.
                SVLINc(J) = 0    'NO SVLINC at the top as this has already been applied
                Exit For
            End If
        Next
        ' Scans upward from the bottom node and stops at the first node where SVL turns from
        ' nonzero above to zero below.
        For J = nOUT To 1 Step -1
            'Find the last J that touches the Stratum
            If SVL(J) = 0 And SVL(J - 1) <> 0 Then
                SVL(J - 1) = 0
                Exit For
            End If
        Next

        ' Applies the trimmed arrays over every node through Surcharge_ApplySVE_toQ.
        Call SurchargeApplyLateralFromVertical(SB, STG, WL, SVLINc, SVL, SVRINC, SVR, DataPoints_SEGMENTWISE)

    End Sub
    ''' <summary>
    ''' Builds vertical stress only on the side of the wall where the strip lies, then converts it
    ''' to spring loads. kCHECK is passed on as ProjectionInsideOutside, which makes the spread
    ''' angle come from the soil friction angle. IncludeExcavationZoneForExternalWalls clears the
    ''' arrays from the excavation node down.
    ''' </summary>
    Public Sub StripSurcharge_ApplyFromVerticalStressAndKaOneDirection(ByRef S As Surcharge _
                                                 , ByRef SB As WallAnalysis.WallSolver _
                                                 , ByRef WL As StageListHelpers.StageSettings _
                                                 , ByRef wv As SummaryTableBuilder.DesignSection _
                                                 , ByRef STG As Integer _
                                                 , ByVal BetaDeg As Double _
                                                 , ByRef k As Double _
                                                 , ByRef kCHECK As Double _
                                                 , ByRef SP As SoilCodeDefaults.SoilCodeSet _
                                                 , ByRef DataPoints_SEGMENTWISE As WallAnalysis.RetainingWall _
                                                 , ByVal IncludeExcavationZoneForExternalWalls As Boolean _
                                                 , ByRef gi As CountryLookup.ProjectModel)

        Dim nOUT As Integer = SB.RES.EL.GetUpperBound(0)
        Dim SVL(nOUT) As Double
        Dim SVR(nOUT) As Double
        Dim SVLINc(nOUT) As Double
        Dim SVRINC(nOUT) As Double

        Dim X1 As Double = WL.LeftSurface(0).X
        Dim X2 As Double = WL.RightSurface(WL.RightSurface.GetUpperBound(0)).X
        Dim DistributionAngle As Double = 90 - BetaDeg
        DistributionAngle *= Math.PI / 180

        ' The reference x is the left face (SB.RES.x), or the first right-surface point when the
        ' strip starts right of it.
        Dim XRef As Double = SB.RES.x
        If S.GetX(0) > WL.RightSurface(0).X Then
            XRef = WL.RightSurface(0).X
        End If

        ' k is passed on as the LoadFactor that scales the stresses; the results land in either
        ' the left or the right arrays, depending on which side the strip is.
        Call StripSurcharge_ApplyToVerticalOneDirection(S, STG, XRef, WL, wv _
                                                , X1, X2, DistributionAngle, SB.RES.EL, SVLINc _
                                                , SVL, SVRINC, SVR, k, kCHECK, SP, gi)

        ' From the node Find_iExc returns through SB.NodeCount(), all four arrays are zeroed. A
        ' negative index means nothing is cleared.
        If IncludeExcavationZoneForExternalWalls Then
            Dim iexc As Integer = WallDesign.Find_iExc(SB, WL)
            If iexc >= 0 Then
                For J = iexc To SB.NodeCount()
                    SVLINc(J) = 0
                    SVL(J) = 0
                    SVRINC(J) = 0
                    SVR(J) = 0
                Next
            End If
        End If
        ' The arrays are passed in the order SVL, SVLINc, SVR, SVRINC into parameters declared as
        ' SVLINC, SVL, SVRINC, SVR, over nodes 0 to nOUT.
        Call Surcharge_ApplySVE_toQ(SB, STG, WL, SVL, SVLINc, SVR, SVRINC, 0, nOUT, DataPoints_SEGMENTWISE)

    End Sub

    ''' <summary>
    ''' Returns 0 unless the spring is active at stage IEP and SV is nonzero. Otherwise it returns
    ''' Ka * SV, using Coulomb Ka when the active wall friction delta is nonzero and Rankine Ka when
    ''' it is zero. Example: Ka 0.33 with SV 30 gives 9.9.
    ''' </summary>
    Public Function SurchargeOnSpringFromKaSV(ByRef ep As SoilMath.SoilData2 _
                                              , ByRef IEP As Integer _
                                              , ByRef SV As Double _
                                              , ByRef DataPoints_SEGMENTWISE As WallAnalysis.RetainingWall) As Double
        SurchargeOnSpringFromKaSV = 0
        If ep.IsActive(IEP) And SV <> 0 Then
            Dim Ka As Double
            ' Delta depends on the wall segment data and the spring's VoidRatio value at this
            ' stage; that same value is the soil argument to both Ka formulas.
            Dim Delta As Double = SoilSpringSetup.Return_ActiveWallFrictionDeltaRAD(DataPoints_SEGMENTWISE, ep.VoidRatio(IEP))
            If Delta <> 0 Then
                Ka = EarthPressure.Coulomb_Ka(ep.VoidRatio(IEP), BinaryResources.GetDouble(12), 0, Delta, True, True)
            Else
                Ka = EarthPressure.Rankine_Ka(ep.VoidRatio(IEP), True)
            End If
            Return Ka * SV
        End If
    End Function
    ''' <summary>
    ''' Returns ep.Ko(IEP) * SV for an active spring with nonzero SV, and 0 otherwise.
    ''' </summary>
    Public Function SurchargeOnSpringFromKoSV(ByRef ep As SoilMath.SoilData2 _
                                              , ByRef IEP As Integer _
                                              , ByRef SV As Double _
                                              , ByRef DataPoints_SEGMENTWISE As WallAnalysis.RetainingWall) As Double
        SurchargeOnSpringFromKoSV = 0
        If ep.IsActive(IEP) And SV <> 0 Then
            Return ep.Ko(IEP) * SV
        End If
    End Function
    ''' <summary>
    ''' Blends the two pressures, not the coefficients: Ka-pressure + (Ko-pressure - Ka-pressure) *
    ''' wl.KoWeight. Example: 10 and 16 with KoWeight 0.25 give 11.5.
    ''' </summary>
    Public Function SurchargeOnSpringFromKaKoSV(ByRef ep As SoilMath.SoilData2 _
                                                      , ByRef IEP As Integer _
                                                      , ByRef SV As Double _
                                                      , ByRef DataPoints_SEGMENTWISE As WallAnalysis.RetainingWall _
                                                      , ByRef wl As StageListHelpers.StageSettings) As Double
        Dim Ka As Double = SurchargeOnSpringFromKaSV(ep, IEP, SV, DataPoints_SEGMENTWISE)
        Dim Ko As Double = SurchargeOnSpringFromKoSV(ep, IEP, SV, DataPoints_SEGMENTWISE)
        Return Ka + (Ko - Ka) * wl.KoWeight
    End Function
    ''' <summary>
    ''' Uses the full surface span, from the first left-surface x to the last right-surface x, as
    ''' the support bounds for every surcharge.
    ''' </summary>
    Public Sub StripSurcharges_ApplyToVerticalStress(ByRef a() As Surcharge _
                                   , ByRef SB As WallAnalysis.WallSolver _
                                   , ByRef WL As StageListHelpers.StageSettings _
                                   , ByRef wv As SummaryTableBuilder.DesignSection _
                                   , ByRef IEP As Integer _
                                   , ByRef SVL() As Double _
                                   , ByRef SVR() As Double _
                                   , ByRef POSNEG As Double _
                                   , ByRef Soil As SoilCodeDefaults.SoilCodeSet _
                                   , ByRef BEARING As Integer _
                                   , ByRef BoringID As String _
                                   , ByRef Elev As Integer _
                                   , ByRef override_Percent As Boolean _
                                   , ByRef Percent As Double _
                                   , ByRef Summary As String)

        Dim X1 As Double = WL.LeftSurface(0).X
        Dim X2 As Double = WL.RightSurface(WL.RightSurface.GetUpperBound(0)).X

        StripSurcharges_ApplyToVerticalStresses(a, SB, WL, wv, IEP, SVL, SVR _
            , POSNEG, X1, X2, Soil, BEARING _
            , BoringID, Elev, override_Percent, Percent, Summary)

    End Sub
    ''' <summary>
    ''' Adds the vertical stress of every surcharge active at IEP into SVL and SVR, each scaled by
    ''' its own factor from FootingLoadFactors.LoadFactor_StripSurcharge. A Nothing or empty array
    ''' does nothing.
    ''' </summary>
    Public Sub StripSurcharges_ApplyToVerticalStresses(ByRef a() As Surcharge _
                                   , ByRef SB As WallAnalysis.WallSolver _
                                   , ByRef WL As StageListHelpers.StageSettings _
                                   , ByRef wv As SummaryTableBuilder.DesignSection _
                                   , ByRef IEP As Integer _
                                   , ByRef SVL() As Double _
                                   , ByRef SVR() As Double _
                                   , ByRef POSNEG As Double _
                                   , ByRef X1 As Double _
                                   , ByRef X2 As Double _
                                   , ByRef Soil As SoilCodeDefaults.SoilCodeSet _
                                   , ByRef BEARING As Integer _
                                   , ByRef BoringID As String _
                                   , ByRef Elev As Integer _
                                   , ByRef override_Percent As Boolean _
                                   , ByRef Percent As Double _
                                   , ByRef Summary As String)
        If a Is Nothing Then Exit Sub
        If a.GetUpperBound(0) < 0 Then Exit Sub

        Dim nIN1 As Integer = SVL.GetUpperBound(0)
        Dim nIN2 As Integer = SVR.GetUpperBound(0)
        Dim nOUT As Integer = SB.RES.EL.GetUpperBound(0)

        ' ReDim without Preserve replaces the array with zeros, and through ByRef the caller sees
        ' the new array. Passing arrays already sized to the node count keeps their contents.
        If nIN1 <> nOUT Then ReDim SVL(nOUT)
        If nIN2 <> nOUT Then ReDim SVR(nOUT)

        Dim NewLoadFactor As Double
        For J = 0 To a.GetUpperBound(0)

            If a(J).IsActive(IEP) Then
                ' The surcharge index J and the override/percent arguments go to the load-factor
                ' routine, which may update Summary through ByRef.
                NewLoadFactor = FootingLoadFactors.LoadFactor_StripSurcharge(IEP, a(J), J, wv, WL, Soil, BEARING _
                                               , BoringID, Elev, override_Percent, Percent, Summary, False, Nothing)
                StripSurcharge_ApplyToVerticalStress(a(J), SB, WL, wv, IEP _
                                            , X1, X2, SVL, SVR, POSNEG, NewLoadFactor)

            End If
        Next J

    End Sub
    ''' <summary>
    ''' Adds one strip's vertical stress at the wall nodes on the side the strip lies. The left side
    ''' applies at the wall x where ActiveSpringsB is active; the right side applies at the first
    ''' right-surface point where PassiveSpringsB is active. The value in K (from POSNEG) reaches
    ''' DistributeSurchargeAtXZ as its Di angle, and LoadFactor as its multiplier.
    ''' </summary>
    Public Sub StripSurcharge_ApplyToVerticalStress(ByRef a As Surcharge _
                                 , ByRef SB As WallAnalysis.WallSolver _
                                 , ByRef WL As StageListHelpers.StageSettings _
                                 , ByRef wv As SummaryTableBuilder.DesignSection _
                                 , ByRef IEP As Integer _
                                 , ByRef X1 As Double _
                                 , ByRef X2 As Double _
                                 , ByRef SVL() As Double _
                                 , ByRef SVR() As Double _
                                 , ByRef POSNEG As Double _
                                 , ByRef LoadFactor As Double)

        Dim DELTA_Z As Double
        Dim MyX1 As Double
        Dim MyX2 As Double
        Dim K As Double = POSNEG

        MyX1 = X1
        MyX2 = X2

        ' Rounding to 15 decimals keeps floating noise from moving a strip that ends exactly at
        ' the wall onto the wrong side. A strip ending left of X1 adds nothing.
        If Math.Round(a.GetX(1), 15) <= Math.Round(SB.RES.x, 15) Then
            If a.GetX(1) < X1 Then Exit Sub
            'Left Side
            MyX2 = SB.RES.x
            MyX1 = Math.Min(MyX1, a.GetX(0))
            For I = 0 To SB.RES.EL.GetUpperBound(0)
                If SB.ActiveSpringsB(I).IsActive(IEP) Then
                    DELTA_Z = DistributeSurchargeAtXZ(a, IEP, SB.RES.x, SB.RES.EL(I) _
                                        , WL, wv, MyX1, MyX2, K, LoadFactor)
                    SVL(I) += DELTA_Z
                End If
            Next
        Else

            ' Right-side strips starting beyond X2 add nothing. The support span runs from the
            ' right face to whichever is further right, X2 or the strip's end.
            If a.GetX(0) > X2 Then Exit Sub

            'Right Side
            MyX1 = WL.RightSurface(0).X
            MyX2 = Math.Max(MyX2, a.GetX(1))
            For I = 0 To SB.RES.EL.GetUpperBound(0)
                If SB.PassiveSpringsB(I).IsActive(IEP) Then
                    DELTA_Z = DistributeSurchargeAtXZ(a, IEP, WL.RightSurface(0).X, SB.RES.EL(I) _
                                        , WL, wv, MyX1, MyX2, K, LoadFactor)
                    SVR(I) += DELTA_Z
                End If
            Next

        End If

    End Sub
    ''' <summary>
    ''' Returns the vertical stress at (X, Z) from one strip times k. It returns 0 when k is 0
    ''' (which lets load combinations switch the strip off), when the strip is inactive at IEP, or
    ''' when it sits on the wall.
    ''' </summary>
    Public Function DistributeSurchargeAtXZ(ByRef a As Surcharge _
                                            , ByRef IEP As Integer _
                                            , ByRef X As Double _
                                            , ByRef Z As Double _
                                            , ByRef WL As StageListHelpers.StageSettings _
                                            , ByRef wv As SummaryTableBuilder.DesignSection _
                                            , ByRef X1 As Double _
                                            , ByRef X2 As Double _
                                            , ByRef Di As Double _
                                            , ByRef k As Double) As Double

        'This allows the surcharge to be turned on and off using load combinations
        If k = 0 Then Exit Function

        If a.IsActive(IEP) = False Then Exit Function

        If a.IsOnWall Then Exit Function

        ' Di is the spread angle in radians; X1 and X2 bound how far the spread base may extend.
        Dim DELTA_Z As Double = DistributeVerticalSurchageAtXZspecial(a, IEP _
                                                                       , X _
                                                                       , Z _
                                                                       , Di _
                                                                       , X1 _
                                                                       , X2)
        DELTA_Z *= k

        Return DELTA_Z

    End Function
    ''' <summary>
    ''' Returns False as soon as any surface point with x inside [x1, x2] has a Y different from
    ''' zActv at 15 decimals. It returns True when all such points match or none lie in range.
    ''' </summary>
    Public Function StageSurfacePointsAreHorizontal(ByRef surf() As GraphDrawing2.DataPoint _
                                                    , ByRef x1 As Double _
                                                    , ByRef x2 As Double _
                                                    , ByRef zActv As Double) As Boolean

        'Given a surface and points x1 and x2, determine if the surface is horizontal

        StageSurfacePointsAreHorizontal = True
        ' Every point is checked with no early exit, so the result is the same whatever order the
        ' points come in.
        For J = 0 To surf.GetUpperBound(0)
            If PointIsWithin(surf(J).X, x1, x2) Then
                If Math.Round(surf(J).Y, 15) <> Math.Round(zActv, 15) Then
                    StageSurfacePointsAreHorizontal = False
                End If
            End If
        Next

    End Function

    ''' <summary>
    ''' Both bounds are inclusive. Example: X = 5 with bounds 5 and 10 returns True.
    ''' </summary>
    Public Function PointIsWithin(ByVal X As Double _
                                  , ByRef BaseSupportL As Double _
                                  , ByRef BaseSupportR As Double) As Boolean
        'This function is based upon the support points
        PointIsWithin = True
        If X < BaseSupportL Or X > BaseSupportR Then
            PointIsWithin = False
        End If
    End Function

    ''' <summary>
    ''' Stress at a point from one strip piece from E to E1 with intensity U: the piece's force U *
    ''' |E1 - E| spread over the effective length Le. Example: U 20 on a 2-wide piece with Le 8
    ''' gives 5.
    ''' </summary>
    Public Function DistributeVerticalSurchargeAtXZ(ByRef U As Double _
                                    , ByRef E As Double _
                                    , ByRef E1 As Double _
                                    , ByRef E2 As Double _
                                    , ByRef G1 As Double _
                                    , ByRef G2 As Double _
                                    , ByRef X As Double _
                                    , ByRef Z As Double _
                                    , ByRef Di As Double) As Double

        DistributeVerticalSurchargeAtXZ = 0
        ' A zero-width piece carries no force, so it returns 0 before any geometry is computed.
        If Math.Abs(E - E1) = 0 Then Exit Function

        'Calculate the effective length (Le)
        Dim Le As Double = EffectiveLengthAtElevationRestricted(E, E1, E2, G1, G2, X, Z, Di)

        ' Le = 0 means the point is outside the spread zone; returning 0 also avoids dividing by
        ' zero.
        Select Case Le
            Case 0
                DistributeVerticalSurchargeAtXZ = 0
            Case Else
                Return U * Math.Abs(E1 - E) / Le
        End Select

    End Function


    ''' <summary>
    ''' Stress at (X, Z) from the whole strip: the load is interpolated at the fraction returned by
    ''' EffectiveBaseLengthAtElevation, then spread from the strip width over the base length at
    ''' that depth. A zero-width strip returns 0.
    ''' </summary>
    Public Function DistributeVerticalSurchageAtXZspecial(ByRef UNFACTORED As Surcharge _
                                    , ByRef IEP As Integer _
                                    , ByRef X As Double _
                                    , ByRef Z As Double _
                                    , ByRef Di As Double _
                                    , ByRef X1 As Double _
                                    , ByRef X2 As Double) As Double

        If Math.Abs(UNFACTORED.GetX(1) - UNFACTORED.GetX(0)) = 0 Then Exit Function
        Dim ActiveBaseLength As Double
        Dim BaseAngle As Double

        ' The True flag makes the base routine also reject points below its cut line; BaseAngle
        ' receives the interpolation fraction, not an angle.
        ActiveBaseLength = EffectiveBaseLengthAtElevation(UNFACTORED, IEP, X, Z, Di, X1, X2, True, BaseAngle)

        Select Case ActiveBaseLength
            Case 0
                Return 0
            Case Else
                ' Example: end loads 10 and 20 at fraction 0.25 give 12.5. With a 2-wide strip and
                ' base length 5, the stress is 12.5 * 2 / 5 = 5.
                Dim SVBase As Double = BaseAngle * (UNFACTORED.GetStageZ(1, IEP) - UNFACTORED.GetStageZ(0, IEP)) + UNFACTORED.GetStageZ(0, IEP)
                Return SVBase * (UNFACTORED.GetX(1) - UNFACTORED.GetX(0)) / ActiveBaseLength
        End Select

    End Function

    ''' <summary>
    ''' Sums the stress at a point from a strip cut into small pieces along its surface profile.
    ''' Each piece carries the load interpolated at its midpoint and is passed to
    ''' DistributeVerticalSurchargeAtXZ. SVdummy holds x positions and ELdummy the matching
    ''' elevations.
    ''' </summary>
    Public Function IntegrateStripSurchargeDistribution(ByRef UNFACTORED As Surcharge _
                                    , ByRef IEP As Integer _
                                    , ByRef G1 As Double _
                                    , ByRef G2 As Double _
                                    , ByRef X As Double _
                                    , ByRef Z As Double _
                                    , ByRef Di As Double _
                                    , ByRef WL As StageListHelpers.StageSettings _
                                    , ByRef wv As SummaryTableBuilder.DesignSection) As Double

        'Integrate the vertical stress as a function of elev and backfill angle
        Dim TotalLoad As Double

        Dim SVdummy(2) As Double
        Dim ELdummy(2) As Double

        SVdummy(0) = UNFACTORED.GetX(0)
        ELdummy(0) = UNFACTORED.GetZ(0, IEP)
        SVdummy(1) = UNFACTORED.GetX(1)
        ELdummy(1) = UNFACTORED.GetZ(1, IEP)

        ' For non-surface strips the two end points are replaced by the stage surface profile
        ' between them, so pieces follow the ground.
        If UNFACTORED.IsSurface = False Then
            Call InsertStageSurfacePoints(SVdummy, ELdummy, WL _
                                                       , UNFACTORED.GetX(0) _
                                                       , UNFACTORED.GetX(1) _
                                                       , UNFACTORED.GetZ(0, IEP) _
                                                       , UNFACTORED.GetZ(1, IEP))
        End If

        Dim SLOPE_Z, SLOPE_SV As Double
        If UNFACTORED.GetX(0) <> UNFACTORED.GetX(1) Then
            Dim SV As Double
            SLOPE_SV = (UNFACTORED.GetStageZ(1, IEP) - UNFACTORED.GetStageZ(0, IEP)) / (UNFACTORED.GetX(1) - UNFACTORED.GetX(0))

            ' Target piece width: 1 unit, or 0.5 when UnitSystem is above 1.
            SLOPE_Z = 1
            If wv.ProjectInfo.UnitSystem > 1 Then SLOPE_Z = 0.5

            Dim NS As Double = BinaryResources.GetDouble(85)
            Dim nLoadLocations As Integer
            Dim NewX, NewZ, SegArea, ELdummy3 As Double
            For J = 0 To SVdummy.GetUpperBound(0) - 1

                ' The piece count is segment length / SLOPE_Z rounded, but not below the
                ' BinaryResources minimum NS. Example: a 3-long segment with SLOPE_Z 0.5 gives 6
                ' pieces unless NS is larger.
                nLoadLocations = CInt((SVdummy(J + 1) - SVdummy(J)) / SLOPE_Z)
                nLoadLocations = CInt(Math.Max(nLoadLocations, NS))
                SegArea = (SVdummy(J + 1) - SVdummy(J)) / (nLoadLocations)
                NewZ = (ELdummy(J + 1) - ELdummy(J)) / (nLoadLocations)

                For I = 0 To nLoadLocations - 1
                    NewX = SVdummy(J) + SegArea * I
                    ' Each piece's elevation is taken at its midpoint along the segment.
                    ELdummy3 = ELdummy(J) + NewZ * I + NewZ * 0.5
                    ' Load at the piece midpoint, interpolated linearly in x between the end
                    ' loads. Example: end loads 10 and 20 over x 0 to 4 give a slope of 2.5; a
                    ' midpoint at x 1.25 gets 13.125.
                    SV = UNFACTORED.GetStageZ(0, IEP) + SLOPE_SV * (NewX + SegArea / 2 - UNFACTORED.GetX(0))

                    TotalLoad += DistributeVerticalSurchargeAtXZ(SV, NewX, NewX + SegArea, ELdummy3, G1 _
                                                 , G2, X, Z, Di)

                Next I
            Next J
        End If

        Return TotalLoad
    End Function

    ''' <summary>
    ''' Replaces both arrays with a polyline: the start point, then surface vertices strictly
    ''' between StageX1 and StageX2, then the end point. The left surface is used for a strip ending
    ''' at or before its last point; the right surface is used for a strip starting at or after the
    ''' right surface's first point. A strip spanning the wall gets only its two ends.
    ''' </summary>
    Public Sub InsertStageSurfacePoints(ByRef SurfX() As Double _
                                      , ByRef SurfZ() As Double _
                                      , ByRef WL As StageListHelpers.StageSettings _
                                      , ByRef StageX1 As Double _
                                      , ByRef StageX2 As Double _
                                      , ByRef StageZX1 As Double _
                                      , ByRef StageZX2 As Double)

        'Made 7-31-2012
        'Use this to integrate along triangular distributions

        ReDim SurfX(0 To 0)
        ReDim SurfZ(0 To 0)
        'Integrate along the stress blocks
        Dim NewJ As Integer = 0
        SurfX(0) = StageX1
        SurfZ(0) = StageZX1
        Dim nT As Integer = WL.LeftSurface.GetUpperBound(0)
        ' Comparing at 15 decimals keeps a strip ending exactly at the last left-surface point on
        ' the left branch.
        If Math.Round(StageX2, 15) <= Math.Round(WL.LeftSurface(nT).X, 15) Then
            For J = 0 To WL.LeftSurface.GetUpperBound(0)
                ' A vertex is taken only if it lies beyond the last point added, so x stays
                ' increasing. Example: a strip from 2 to 8 over vertices at 0, 5 and 10 yields
                ' points 2, 5 and 8.
                If WL.LeftSurface(J).X > SurfX(NewJ) And WL.LeftSurface(J).X < StageX2 Then
                    NewJ += 1
                    ReDim Preserve SurfX(0 To NewJ)
                    ReDim Preserve SurfZ(0 To NewJ)
                    SurfX(NewJ) = WL.LeftSurface(J).X
                    SurfZ(NewJ) = WL.LeftSurface(J).Y
                End If
            Next
        ElseIf Math.Round(StageX1, 15) >= Math.Round(WL.RightSurface(0).X, 15) Then
            ' Same vertex selection on the right surface.
            For J = 0 To WL.RightSurface.GetUpperBound(0)
                If WL.RightSurface(J).X > SurfX(NewJ) And WL.RightSurface(J).X < StageX2 Then
                    NewJ += 1
                    ReDim Preserve SurfX(0 To NewJ)
                    ReDim Preserve SurfZ(0 To NewJ)
                    SurfX(NewJ) = WL.RightSurface(J).X
                    SurfZ(NewJ) = WL.RightSurface(J).Y
                End If
            Next
        End If
        ' The end point is always appended, so the result has at least two points.
        NewJ += 1
        ReDim Preserve SurfX(0 To NewJ)
        ReDim Preserve SurfZ(0 To NewJ)
        SurfX(NewJ) = StageX2
        SurfZ(NewJ) = StageZX2

    End Sub

    'TESTED FEB 23, 2011
    Public Function EffectiveLengthAtElevation(ByRef XL As Double _
                                             , ByRef XR As Double _
                                             , ByRef zL As Double _
                                             , ByRef X As Double _
                                             , ByRef Z As Double _
                                             , ByRef SO_XR As Double _
                                             , ByRef GRND_S_XR As Double _
                                             , ByRef ThetaRAD As Double) As Double

        'Return the effective length of a sloped line load

        EffectiveLengthAtElevation = 0

        'Early Abort
        If Z > zL Then Exit Function

        ' m is negative for spread angles between 0 and 90 degrees, so dividing a depth by m moves
        ' x outward from the strip.
        Dim m As Double = -Math.Tan(ThetaRAD)
        Dim zLINE, XrLINE, xlLINE As Double

        ' A point right of the strip is reached only below the spread line from the right edge.
        ' The left limit is then the left edge projected down to depth Z, but not left of SO_XR.
        ' Example: XL 0, XR 2, zL 10, 45° (m = -1), X 5, Z 6: zLINE 7, limit -4, length 9.
        If X >= XR Then
            zLINE = zL + (m * (X - XR))
            If Not (Z > zLINE) Then
                XrLINE = XL + ((zL - Z) / m)
                XrLINE = Math.Max(XrLINE, SO_XR)
                EffectiveLengthAtElevation = X - XrLINE
            End If
        ElseIf X <= XL Then
            ' Mirror case for a point left of the strip: the right limit is the right edge
            ' projected down, capped at GRND_S_XR.
            zLINE = zL - (m * (X - XL))
            If Not (Z > zLINE) Then
                xlLINE = XR - ((zL - Z) / m)
                xlLINE = Math.Min(xlLINE, GRND_S_XR)
                EffectiveLengthAtElevation = xlLINE - X
            End If
        Else
            ' Beneath the strip, the length is the gap between both edges projected down, clipped
            ' by SO_XR and GRND_S_XR. Example: XL 0, XR 2, zL 10, m = -1, Z 7 gives -3 and 5, so
            ' length 8 when unclipped.
            Dim XL1 As Double = Math.Max(XL + ((zL - Z) / m), SO_XR)
            Dim XL2 As Double = XR - ((zL - Z) / m)
            XL2 = Math.Min(XL2, GRND_S_XR)
            EffectiveLengthAtElevation = Math.Abs(XL1 - XL2)
        End If

    End Function
    ''' <summary>
    ''' Same as EffectiveLengthAtElevation, except that outside the strip the far limit is the far
    ''' edge shifted by the point's horizontal distance rather than projected to depth Z. This keeps
    ''' the spread symmetric about the strip whatever the depth.
    ''' </summary>
    Public Function EffectiveLengthAtElevationRestricted(ByRef XL As Double _
                                                          , ByRef XR As Double _
                                                          , ByRef zL As Double _
                                                          , ByRef X As Double _
                                                          , ByRef Z As Double _
                                                          , ByRef SO_XR As Double _
                                                          , ByRef GRND_S_XR As Double _
                                                          , ByRef ThetaRAD As Double) As Double

        'Return the effective length of a sloped line load
        'May 29, 2012

        EffectiveLengthAtElevationRestricted = 0

        'Early Abort
        If Z > zL Then Exit Function

        ' Example: XL 0, XR 2, X 5 gives a start of 0 - 3 = -3 and length 8 at every depth below
        ' the spread line, where the unrestricted form gives 9 at Z 6.
        Dim m As Double = -Math.Tan(ThetaRAD)

        If X >= XR Then

            Dim zLINE As Double = zL + (m * (X - XR))
            If Not (Z > zLINE) Then

                'Start of restriction
                Dim xr2 As Double = XL - (X - XR)
                ' The start is not allowed left of SO_XR.
                xr2 = Math.Max(xr2, SO_XR)
                EffectiveLengthAtElevationRestricted = X - xr2

            End If

        ElseIf X <= XL Then

            Dim zLINE As Double = zL - (m * (X - XL))
            If Not (Z > zLINE) Then

                'Start of restriction
                Dim xl2 As Double = XR + (XL - X)
                ' The end is capped at GRND_S_XR, as in the left-side mirror case.
                xl2 = Math.Min(xl2, GRND_S_XR)
                EffectiveLengthAtElevationRestricted = xl2 - X

            End If

        Else

            ' Beneath the strip the result is the same as the unrestricted form.
            Dim XL1 As Double = Math.Max(XL + ((zL - Z) / m), SO_XR)
            Dim XL2 As Double = XR - ((zL - Z) / m)
            XL2 = Math.Min(XL2, GRND_S_XR)
            EffectiveLengthAtElevationRestricted = Math.Abs(XL1 - XL2)

        End If

    End Function
    ''' <summary>
    ''' Returns the width of the spread base under the strip at depth Z, as seen from X, and sets
    ''' THETA to the fraction along the strip used to interpolate its load. It returns 0 for points
    ''' above the strip or outside the spread lines.
    ''' </summary>
    Public Function EffectiveBaseLengthAtElevation(ByRef UNFACTORED As Surcharge _
                                                     , ByRef IEP As Integer _
                                                     , ByRef X As Double _
                                                     , ByRef Z As Double _
                                                     , ByRef Di As Double _
                                                     , ByRef X1 As Double _
                                                     , ByRef X2 As Double _
                                                     , ByVal caller_DistributeSurchargeAtXZspecial As Boolean _
                                                     , ByRef THETA As Double) As Double

        'Return the effective length of a sloped line load
        'Return where the line loads intersect with a plane placed at the elevation Z
        'May 29, 2012

        EffectiveBaseLengthAtElevation = 0
        Dim zCut As Double
        Dim m As Double = -Math.Tan(Di)

        ' Right of the strip: zLINEa is the right edge's spread line at X. Example: X0 0, X1 2,
        ' both at Z 10, m = -1, X 5: zLINEa 7, trialX 0 - (7 - 10) / -1 = -3, base 8.
        If X >= UNFACTORED.GetX(1) Then
            If Z > UNFACTORED.GetZ(1, IEP) Then Exit Function
            Dim zLINEa As Double = UNFACTORED.GetZ(1, IEP) + m * (X - UNFACTORED.GetX(1))
            If Z > zLINEa Then Exit Function

            Dim trialX As Double = UNFACTORED.GetX(0) - (zLINEa - UNFACTORED.GetZ(0, IEP)) / m
            trialX = Math.Max(trialX, X1)

            ' With the flag, zCut is the line from trialX through the same slope, and points below
            ' it return 0. Without the flag, zCut keeps its default 0 in the THETA formula.
            ' Example continued: zCut = 7 - 8 = -1, so Z 3 gives THETA (3 + 1) / (7 + 1) = 0.5.
            If caller_DistributeSurchargeAtXZspecial Then
                zCut = zLINEa + m * (X - trialX)
                If Z < zCut Then Exit Function
            End If
            THETA = (Z - zCut) / (zLINEa - zCut)
            EffectiveBaseLengthAtElevation = X - trialX

        ElseIf X <= UNFACTORED.GetX(0) Then
            ' Mirror case for a point left of the strip: the far limit is capped at X2 and the
            ' base is measured rightward from X.
            If Z > UNFACTORED.GetZ(0, IEP) Then Exit Function
            Dim BaseLine As Double = UNFACTORED.GetZ(0, IEP) - m * (X - UNFACTORED.GetX(0))
            If Z > BaseLine Then Exit Function

            Dim trialX As Double = UNFACTORED.GetX(1) + (BaseLine - UNFACTORED.GetZ(1, IEP)) / m
            trialX = Math.Min(trialX, X2)

            If caller_DistributeSurchargeAtXZspecial Then
                zCut = BaseLine - m * (X - trialX)
                If Z < zCut Then Exit Function
            End If
            THETA = (Z - zCut) / (BaseLine - zCut)
            EffectiveBaseLengthAtElevation = trialX - X

        Else
            ' Beneath the strip, only points below the left end elevation count.
            If Z > UNFACTORED.GetZ(0, IEP) Then Exit Function
            ' Base = strip width widened by the spread on both sides: width + |2 * depth / m|.
            ' Example: width 2, depth 3, m = -1 gives 8. THETA is X's fraction across the strip,
            ' so 0.5 in a 0-to-2 strip gives 0.25.
            EffectiveBaseLengthAtElevation = (UNFACTORED.GetX(1) - UNFACTORED.GetX(0)) + Math.Abs(2 * (Z - UNFACTORED.GetZ(0, IEP)) / m)
            THETA = (X - UNFACTORED.GetX(0)) / (UNFACTORED.GetX(1) - UNFACTORED.GetX(0))
        End If

    End Function
    ''' <summary>
    ''' Turns a line load into a narrow temporary strip of width Di centred on the load, with
    ''' intensity Pz / Di, and applies it through StripSurcharges_ApplyFromVerticalStressAndKa with
    ''' IncludesOCR True. Example: Pz 10 with Di 0.5 gives 20 per unit width.
    ''' </summary>
    Public Sub LineLoad_ApplyToWallWithDistributionAngle(ByRef Q As LineLoads.LineLoad _
                                           , ByRef SB As WallAnalysis.WallSolver _
                                           , ByRef WL As StageListHelpers.StageSettings _
                                           , ByRef wv As SummaryTableBuilder.DesignSection _
                                           , ByRef IEP As Integer _
                                           , ByVal BetaDeg As Double _
                                           , ByRef k As Double _
                                           , ByRef kCH As Double _
                                           , ByRef OCR_ As SoilCodeDefaults.SoilCodeSet _
                                           , ByRef ClaySpringConstants As Boolean _
                                           , ByRef custloaddist As BoringHelpers.Boring _
                                           , ByRef BoringList As List(Of EarthPressure.SoilLayer2) _
                                           , ByRef ld As Integer _
                                           , ByRef DatapointSegmentWise As WallAnalysis.RetainingWall _
                                           , ByRef gi As CountryLookup.ProjectModel)

        'Make this into a surcharge
        'And then multiply by K0 or Ka if needed

        Dim TemporarySTGinput As New Surcharge
        ' Di is 0.5, or a BinaryResources value when UnitSystem is above 1.
        Dim Di As Double = 0.5
        If gi.GeneralInfo.UnitSystem > 1 Then Di = BinaryResources.GetDouble(82)

        ' Creates stages 0 to IEP; only stage IEP is activated and loaded, so the others stay
        ' inactive with zero loads.
        TemporarySTGinput.RedimStages(IEP)
        TemporarySTGinput.SetActive(IEP, True)
        TemporarySTGinput.X1 = Q.XPosition - (Di / 2)
        TemporarySTGinput.X2 = Q.XPosition + (Di / 2)

        ' A left-side strip that would cross the wall face is shifted to end at the face, keeping
        ' its width; right-side strips are shifted to start at the first right-surface point.
        ' Loads between the faces are left unchanged.
        If Q.XPosition < SB.RES.x Then
            If TemporarySTGinput.X2 > SB.RES.x Then
                TemporarySTGinput.X2 = SB.RES.x
                TemporarySTGinput.X1 = SB.RES.x - Di
            End If
        ElseIf Q.XPosition > WL.RightSurface(0).X Then
            If TemporarySTGinput.X1 < WL.RightSurface(0).X Then
                TemporarySTGinput.X1 = WL.RightSurface(0).X
                TemporarySTGinput.X2 = WL.RightSurface(0).X + Di
            End If
        End If
        ' Both ends get the same vertical load. GetStageZ reads the value just set for stage IEP.
        TemporarySTGinput.Stages(IEP).qZ1 = Q.PzLoads(IEP) / Di
        TemporarySTGinput.Stages(IEP).qZ2 = TemporarySTGinput.GetStageZ(0, IEP)

        ' Because IncludesOCR is True, the two-way route runs unless ld selects CIRIA or
        ' ClaySpringConstants selects the elastic route.
        Call StripSurcharges_ApplyFromVerticalStressAndKa(TemporarySTGinput, SB, WL, wv, IEP, BetaDeg, k, True, kCH _
                    , OCR_, ClaySpringConstants, BoringList, custloaddist, ld, DatapointSegmentWise, gi)

    End Sub
    ''' <summary>
    ''' Adds one strip's vertical stress to the wall nodes on the strip's side only. dir is -1 for a
    ''' strip ending at or left of X, where the left arrays are filled, and 1 otherwise, where the
    ''' right arrays are filled. Uniform loads on flat ground take a direct band fill; all other
    ''' strips are integrated along their surface profile.
    ''' </summary>
    Public Sub StripSurcharge_ApplyToVerticalOneDirection(ByRef a As Surcharge _
                                                  , ByRef IEP As Integer _
                                                  , ByRef X As Double _
                                                  , ByRef WL As StageListHelpers.StageSettings _
                                                  , ByRef wv As SummaryTableBuilder.DesignSection _
                                                  , ByRef SupportStrip_X1 As Double _
                                                  , ByRef SupportStrip_X2 As Double _
                                                  , ByRef DistributionAngle As Double _
                                                  , ByRef elevationProfile() As Double _
                                                  , ByRef SVL_INCREMENT() As Double _
                                                  , ByRef SVL() As Double _
                                                  , ByRef VERTICAL_SVR_INCREMENT() As Double _
                                                  , ByRef VERTICAL_SVR() As Double _
                                                  , ByRef LoadFactor As Double _
                                                  , ByRef ProjectionInsideOutside As Double _
                                                  , ByRef SupportSPACING_ As SoilCodeDefaults.SoilCodeSet _
                                                  , ByRef gi As CountryLookup.ProjectModel)

        Dim J1, J2 As Integer
        Dim SlopeAngleRAD As Double = DistributionAngle
        Dim m As Double = -Math.Tan(SlopeAngleRAD)
        Dim Projections(2) As Double
        Dim nEL As Integer
        Dim dir As Integer = 1
        nEL = elevationProfile.GetUpperBound(0)
        Dim ELEV As Double

        'Indicate the direction
        If a.GetX(1) <= X Then
            ' Left strips fill the SVL arrays, right strips the VERTICAL_SVR arrays.
            dir = -1
        End If

        'Use the wedge angle of the soil below the surcharge edge
        Dim Soil As EarthPressure.SoilLayer2
        ' When ProjectionInsideOutside is nonzero and a point just below the edge nearer the wall
        ' (by a BinaryResources depth) is below ground, the spread angle becomes 45° + φ/2 of the
        ' soil there. Example: φ 30° gives 60°.
        If ProjectionInsideOutside <> 0 Then
            If dir <= 0 Then
                Dim ySurface As Double = SurfaceCalculations.Y_SurfaceGeneral(IEP, a.GetX(1), wv, gi)
                If a.GetZ(1, IEP) - BinaryResources.GetDouble(16) < ySurface Then
                    Soil = UnitConversions.SoilAt_XYZ_DS(IEP, a.GetX(1), a.GetZ(1, IEP) - BinaryResources.GetDouble(16), wv _
                                                         , gi.Borings(wv.BoringIndex), gi.Sleeves, SupportSPACING_, True _
                                                         , wv.UseCustomLineMode, False, False, gi.Slabs, gi, 0)
                    SlopeAngleRAD = Math.PI / 4 + Soil.FrictionAngle / 2
                End If
            Else
                Dim ySurface As Double = SurfaceCalculations.Y_SurfaceGeneral(IEP, a.GetX(0), wv, gi)
                If a.GetZ(0, IEP) - BinaryResources.GetDouble(16) < ySurface Then
                    Soil = UnitConversions.SoilAt_XYZ_DS(IEP, a.GetX(0), a.GetZ(0, IEP) - BinaryResources.GetDouble(16), wv _
                                                         , gi.Borings(wv.BoringIndex), gi.Sleeves, SupportSPACING_, True _
                                                         , wv.UseCustomLineMode, False, False, gi.Slabs, gi, 0)
                    SlopeAngleRAD = Math.PI / 4 + Soil.FrictionAngle / 2
                End If
            End If
        End If

        'Uniform load on a horizontal surface can be applied directly
        If a.IsSurface OrElse a.GetX(0) <> a.GetX(1) Then
            ' The direct fill needs both ends at the same elevation, the same end loads, and flat
            ' left and right surfaces across the strip at that elevation.
            If a.GetZ(0, IEP) = a.GetZ(1, IEP) Then
                If a.GetStageZ(0, IEP) = a.GetStageZ(1, IEP) Then
                    If dir <= 0 Then
                        ' ELEV is where the near edge's spread line meets the wall. If it is below
                        ' the lowest node, the strip does not reach the wall within the profile
                        ' and nothing is added.
                        ELEV = a.GetZ(1, IEP) + m * (X - a.GetX(1))
                    Else
                        ELEV = a.GetZ(0, IEP) - m * (X - a.GetX(0))
                    End If
                    If ELEV < elevationProfile(nEL) Then Exit Sub

                    ' Both surfaces are checked because the strip span may include points of
                    ' either surface.
                    If StageSurfacePointsAreHorizontal(WL.LeftSurface, a.GetX(0), a.GetX(1), a.GetZ(0, IEP)) Then
                        If StageSurfacePointsAreHorizontal(WL.RightSurface, a.GetX(0), a.GetX(1), a.GetZ(0, IEP)) Then
                            ' J1 and J2 are the node band between the near- and far-edge
                            ' projections; the constant load factored by LoadFactor is added over
                            ' that band.
                            DetermineSurchargeProjections(a, IEP, X, SlopeAngleRAD, SupportStrip_X1, SupportStrip_X2, Projections, elevationProfile, J1, J2)
                            If dir <= 0 Then
                                ApplyToSV(J1, J2, SVL_INCREMENT, SVL, a.GetStageZ(0, IEP) * LoadFactor)
                                Exit Sub
                            End If
                            ApplyToSV(J1, J2, VERTICAL_SVR_INCREMENT, VERTICAL_SVR, a.GetStageZ(0, IEP) * LoadFactor)
                            Exit Sub
                        End If
                    End If
                End If
            End If
        End If

        'Integrate along the load
        If dir <= 0 Then
            ' Non-uniform or sloped cases walk the surface profile and add linearly varying stress
            ' between projected vertices.
            IntegrateStripSurchargeDistributionOneDIR(a, IEP, X, SupportStrip_X1, SupportStrip_X2, SlopeAngleRAD, WL, wv _
                                                      , elevationProfile, SVL_INCREMENT, SVL, dir, LoadFactor)
            Exit Sub
        End If
        IntegrateStripSurchargeDistributionOneDIR(a, IEP, X, SupportStrip_X1, SupportStrip_X2, SlopeAngleRAD, WL, wv _
                                                  , elevationProfile, VERTICAL_SVR_INCREMENT, VERTICAL_SVR, dir, LoadFactor)

    End Sub
    ''' <summary>
    ''' Projects both strip edges down to the wall along the spread angle and converts them to node
    ''' indices J1 (top of band) and J2 (bottom). The elevation profile runs from its highest node
    ''' at index 0 to its lowest at nEL. If the near edge projects below the bottom, J1 and J2 are
    ''' left as the caller had them.
    ''' </summary>
    Private Sub DetermineSurchargeProjections(ByRef a As Surcharge _
                                              , ByRef IEP As Integer _
                                              , ByRef X As Double _
                                              , ByRef Angle As Double _
                                              , ByRef SupportStrip_X1 As Double _
                                              , ByRef SupportStrip_X2 As Double _
                                              , ByRef Projections() As Double _
                                              , ByRef elevationProfile() As Double _
                                              , ByRef J1 As Integer _
                                              , ByRef J2 As Integer)
        Dim m As Double = -Math.Tan(Angle)
        Dim nEL As Integer = elevationProfile.GetUpperBound(0)

        'Project the edges of the load down to the wall
        If a.GetX(1) <= X Then
            ' Example: X 10, strip from 2 to 6 at elevation 0, 45° spread (m = -1): Projections(0)
            ' = -4 and Projections(1) = -8.
            Projections(0) = a.GetZ(1, IEP) + m * (X - a.GetX(1))
            Projections(1) = a.GetZ(0, IEP) + m * (X - a.GetX(0))
            ' When the far edge lies beyond the support strip bound, the band runs to the bottom
            ' of the profile.
            If a.GetX(0) <= SupportStrip_X1 Then
                Projections(1) = elevationProfile(nEL)
            End If
        Else
            Projections(0) = a.GetZ(0, IEP) - m * (X - a.GetX(0))
            Projections(1) = a.GetZ(1, IEP) - m * (X - a.GetX(1))
            If a.GetX(1) >= SupportStrip_X2 Then
                Projections(1) = elevationProfile(nEL)
            End If
        End If

        ' If the near edge projects at or below the lowest node, the band is empty.
        If Projections(0) <= elevationProfile(nEL) Then Exit Sub

        ' A projection above the top node starts the band at node 0.
        If Projections(0) >= elevationProfile(0) Then
            J1 = 0
        Else
            J1 = WallDesign.Find_iAtEL(elevationProfile, Projections(0))
        End If
        ' A far projection at or below the lowest node ends the band at nEL.
        If Projections(1) <= elevationProfile(nEL) Then
            J2 = nEL
            Exit Sub
        End If
        J2 = WallDesign.Find_iAtEL(elevationProfile, Projections(1))
    End Sub
    ''' <summary>
    ''' Adds a constant q over a node band with a one-node offset: totals at J1 through J2 - 1,
    ''' increments at J1 + 1 through J2. Example: J1 2 and J2 5 add q to SV at nodes 2, 3, 4 and to
    ''' SVINC at 3, 4, 5.
    ''' </summary>
    Public Sub ApplyToSV(ByRef J1 As Integer _
                         , ByRef J2 As Integer _
                         , ByRef SVINC() As Double _
                         , ByRef SV() As Double _
                         , ByRef q As Double)
        SV(J1) += q
        For J = J1 + 1 To J2 - 1
            SVINC(J) += q
            SV(J) += q
        Next
        SVINC(J2) += q
    End Sub
    ''' <summary>
    ''' Same offset pattern, but q varies linearly with elevation from q1 at node J1 to q2 at node
    ''' J2. Callers pass only JS &lt; JEnd; nodes at equal elevations would make the slope divide by
    ''' zero.
    ''' </summary>
    Public Sub ApplyToSV(ByRef J1 As Integer _
                         , ByRef J2 As Integer _
                         , ByRef SVINC() As Double _
                         , ByRef SV() As Double _
                         , ByRef q1 As Double _
                         , ByRef q2 As Double _
                         , ByRef elevationProfile() As Double)
        SV(J1) += q1
        Dim Slope As Double = 0
        ' Example: q1 10 at elevation 0 and q2 20 at -4 give a slope of -2.5, so a node at -1
        ' receives 12.5.
        Slope = (q2 - q1) / (elevationProfile(J2) - elevationProfile(J1))
        For J = J1 + 1 To J2 - 1
            SVINC(J) += q1 + Slope * (elevationProfile(J) - elevationProfile(J1))
            SV(J) += q1 + Slope * (elevationProfile(J) - elevationProfile(J1))
        Next
        SVINC(J2) += q2
    End Sub
    ''' <summary>
    ''' Walks the strip's surface profile vertex by vertex, projecting each down to the wall along
    ''' the spread line, and adds linearly varying stress between successive projected nodes. Work
    ''' proceeds upward from the bottom, with JEnd moving to each new JS so bands do not overlap.
    ''' Stresses go into the SV/SVINC arrays passed in; the function's return value is never set.
    ''' </summary>
    Public Function IntegrateStripSurchargeDistributionOneDIR(ByRef UNFACTORED As Surcharge _
                                    , ByRef IEP As Integer _
                                    , ByRef E As Double _
                                    , ByRef G1 As Double _
                                    , ByRef G2 As Double _
                                    , ByRef Di As Double _
                                    , ByRef DD As StageListHelpers.StageSettings _
                                    , ByRef wv As SummaryTableBuilder.DesignSection _
                                    , ByRef elevationProfile As Double() _
                                    , ByRef SVINC As Double() _
                                    , ByRef SV As Double() _
                                    , ByRef LeftorRight As Integer _
                                    , ByRef LoadFactor As Double) As Double

        Dim SVdummy(2) As Double
        Dim ELdummy(2) As Double

        SVdummy(0) = UNFACTORED.GetX(0)
        ELdummy(0) = UNFACTORED.GetZ(0, IEP)
        SVdummy(1) = UNFACTORED.GetX(1)
        ELdummy(1) = UNFACTORED.GetZ(1, IEP)

        ' The profile always follows the stage surfaces here, whatever IsSurface is.
        Call InsertStageSurfacePoints(SVdummy, ELdummy, DD _
                                      , UNFACTORED.GetX(0) _
                                      , UNFACTORED.GetX(1) _
                                      , UNFACTORED.GetZ(0, IEP) _
                                      , UNFACTORED.GetZ(1, IEP))

        If UNFACTORED.GetX(0) <> UNFACTORED.GetX(1) Then
            ' SLOPE_SV is the change in factored load per unit x along the strip.
            Dim SLOPE_SV As Double = LoadFactor * (UNFACTORED.GetStageZ(1, IEP) - UNFACTORED.GetStageZ(0, IEP)) / (UNFACTORED.GetX(1) - UNFACTORED.GetX(0))
            Dim nEL As Integer = elevationProfile.GetUpperBound(0)
            Dim SLOPE As Double = -Math.Tan(Di)
            Dim nSurf As Integer
            Dim XCross, ZCross As Double
            Dim JStart, K As Integer
            Dim JS, JEnd As Integer
            Dim JLast As Integer
            Dim ZStart, ZEnd, qStart, qEnd As Double

            ' The left branch walks vertices forward from the crossing or the first vertex; the
            ' right branch walks backward.
            If LeftorRight <= 0 Then
                nSurf = SVdummy.GetUpperBound(0)
                ' A spread line rising from the wall bottom that cuts the strip profile means the
                ' bottom band starts at the crossing, carrying the load interpolated there.
                If GeometryHelpers.Path_Vector_Intesect(SVdummy, ELdummy, XCross, ZCross, -Di, E, elevationProfile(nEL)) Then
                    'Find the first surface point past the crossing
                    JStart = 0
                    For J = 0 To nSurf
                        If SVdummy(J) >= XCross Then
                            JStart = J + 1
                            Exit For
                        End If
                    Next
                    JEnd = nEL
                    ZEnd = elevationProfile(nEL)
                    qEnd = UNFACTORED.GetStageZ(0, IEP) + (XCross - UNFACTORED.GetX(0)) * SLOPE_SV
                    K = JStart
                    ZStart = ELdummy(K) + SLOPE * (E - UNFACTORED.GetX(K))
                    qStart = UNFACTORED.GetStageZ(0, IEP) * LoadFactor + (SVdummy(K) - UNFACTORED.GetX(0)) * SLOPE_SV
                    JS = WallDesign.Find_iAtEL(elevationProfile, ZStart)
                    ' A band is added only when the projected vertex is a valid node above the
                    ' current lower limit.
                    If JS >= 0 And JS < JEnd Then
                        ApplyToSV(JS, JEnd, SVINC, SV, qStart, qEnd, elevationProfile)
                        JLast = K
                        JEnd = JS
                        ZEnd = ZStart
                        qEnd = qStart
                    End If
                Else
                    K = 0
                    ZEnd = ELdummy(K) + SLOPE * (E - UNFACTORED.GetX(K))
                    JEnd = WallDesign.Find_iAtEL(elevationProfile, ZEnd)
                    JLast = 0
                    qEnd = UNFACTORED.GetStageZ(0, IEP) * LoadFactor
                    ' When the first vertex projects off the profile, a ray from the wall bottom
                    ' finds where the spread line meets the strip. A crossing makes the band start
                    ' at the bottom node with the load interpolated at the crossing x.
                    If JEnd < 0 Then
                        Dim Origin As NodeTools.Node
                        Origin.X = E
                        Origin.Y = elevationProfile(nEL)
                        Origin.Z = elevationProfile(nEL)
                        Dim Surface(SVdummy.GetUpperBound(0)) As GraphDrawing2.DataPoint
                        For JJ = 0 To nSurf
                            Surface(JJ).X = SVdummy(JJ)
                            Surface(JJ).Y = ELdummy(JJ)
                        Next
                        ' The left side casts the ray at π/2 - Di; the right side passes Di with
                        ' the opposite flag.
                        Dim Crossings As List(Of NodeTools.Node) = GeometryHelpers.VectorSurfaceLineIntersect(Origin, Math.PI / 2 - Di, Surface, False)
                        If Crossings.Count > 0 Then
                            JEnd = nEL
                            qEnd = UNFACTORED.GetStageZ(0, IEP) * LoadFactor + LoadFactor * (UNFACTORED.GetStageZ(1, IEP) - UNFACTORED.GetStageZ(0, IEP)) * (Crossings(0).X - UNFACTORED.GetX(0)) / (UNFACTORED.GetX(1) - UNFACTORED.GetX(0))
                        End If
                    End If
                End If
                ' Each later vertex projects to a higher node; the stress between it and the
                ' previous limit varies linearly from that vertex's load to the previous one.
                If JLast < nSurf Then
                    For K2 = JLast To nSurf - 1
                        K = K2 + 1
                        ZStart = ELdummy(K) + SLOPE * (E - SVdummy(K))
                        qStart = UNFACTORED.GetStageZ(0, IEP) * LoadFactor + (SVdummy(K) - UNFACTORED.GetX(0)) * SLOPE_SV
                        JS = WallDesign.Find_iAtEL(elevationProfile, ZStart)
                        If JS >= 0 And JS < JEnd Then
                            ApplyToSV(JS, JEnd, SVINC, SV, qStart, qEnd, elevationProfile)
                            JEnd = JS
                            ZEnd = ZStart
                            qEnd = qStart
                        End If
                    Next
                End If
            Else
                ' Mirror of the left branch for strips right of the wall, stepping vertices
                ' backward from the crossing.
                nSurf = SVdummy.GetUpperBound(0)
                If GeometryHelpers.Path_Vector_Intesect(SVdummy, ELdummy, XCross, ZCross, -Di, E, elevationProfile(nEL)) Then
                    'Find the first surface point past the crossing
                    JStart = 0
                    For J = 0 To nSurf
                        If SVdummy(J) >= XCross Then
                            JStart = J + 1
                            Exit For
                        End If
                    Next
                    ' Here JEnd starts as the vertex index JStart, not a node index.
                    JEnd = JStart
                    ZEnd = elevationProfile(nEL)
                    qEnd = UNFACTORED.GetStageZ(0, IEP) * LoadFactor + (XCross - UNFACTORED.GetX(0)) * SLOPE_SV
                    K = JStart - 1
                    ZStart = ELdummy(K) - SLOPE * (E - UNFACTORED.GetX(K))
                    qStart = UNFACTORED.GetStageZ(0, IEP) * LoadFactor + (SVdummy(K) - UNFACTORED.GetX(0)) * SLOPE_SV
                    JS = WallDesign.Find_iAtEL(elevationProfile, ZStart)
                    If JS >= 0 And JS < JEnd Then
                        ApplyToSV(JS, JEnd, SVINC, SV, qStart, qEnd, elevationProfile)
                        JLast = K
                        JEnd = JS
                        ZEnd = ZEnd
                        qEnd = qStart
                    End If
                Else
                    K = 0
                    ZEnd = ELdummy(K) - SLOPE * (E - UNFACTORED.GetX(K))
                    JEnd = WallDesign.Find_iAtEL(elevationProfile, ZEnd)
                    JLast = 0
                    qEnd = UNFACTORED.GetStageZ(0, IEP)
                    If JEnd < 0 Then
                        Dim Origin As NodeTools.Node
                        Origin.X = E
                        Origin.Y = elevationProfile(nEL)
                        Origin.Z = elevationProfile(nEL)
                        Dim Surface(SVdummy.GetUpperBound(0)) As GraphDrawing2.DataPoint
                        For JJ = 0 To nSurf
                            Surface(JJ).X = SVdummy(JJ)
                            Surface(JJ).Y = ELdummy(JJ)
                        Next
                        Dim Crossings As List(Of NodeTools.Node) = GeometryHelpers.VectorSurfaceLineIntersect(Origin, Di, Surface, True)
                        If Crossings.Count > 0 Then
                            JEnd = nEL
                            qEnd = UNFACTORED.GetStageZ(0, IEP) * LoadFactor + LoadFactor * (UNFACTORED.GetStageZ(1, IEP) - UNFACTORED.GetStageZ(0, IEP)) * (Crossings(0).X - UNFACTORED.GetX(0)) / (UNFACTORED.GetX(1) - UNFACTORED.GetX(0))
                        End If
                    End If
                End If
                ' Walks the remaining vertices back toward the first one, adding a band for each
                ' projection that lands above the current limit.
                If JLast > 0 Then
                    For K2 = JLast To 1 Step -1
                        K = K2 - 1
                        ZStart = ELdummy(K) - SLOPE * (E - UNFACTORED.GetX(K))
                        JS = WallDesign.Find_iAtEL(elevationProfile, ZStart)
                        qStart = UNFACTORED.GetStageZ(0, IEP) * LoadFactor + (SVdummy(K) - UNFACTORED.GetX(0)) * SLOPE_SV
                        If JS >= 0 And JS < JEnd Then
                            ApplyToSV(JS, JEnd, SVINC, SV, qStart, qEnd, elevationProfile)
                            JLast = K
                            JEnd = JS
                            ZEnd = ZEnd
                            qEnd = qStart
                        End If
                    Next
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Applies a line load as a triangular lateral pressure between two lines drawn from the load
    ''' to the wall. The upper line is at angle θ and the lower at 45° + θ/2. θ is (90 - STRIP_BETA)
    ''' degrees of the first wall's first stage, in radians, or the friction angle of the soil under
    ''' the load when kCH is nonzero. Loads between the wall faces add nothing.
    ''' </summary>
    Public Sub LineLoad_ApplyToWallWithTriangularDistribution(ByRef Q As LineLoads.LineLoad _
                                             , ByRef SB As WallAnalysis.WallSolver _
                                             , ByRef WL As StageListHelpers.StageSettings _
                                             , ByRef wv As SummaryTableBuilder.DesignSection _
                                             , ByRef IEP As Integer _
                                             , ByVal Percent As Double _
                                             , ByRef k As Double _
                                             , ByRef kCH As Double _
                                             , ByRef OCR_ As SoilCodeDefaults.SoilCodeSet _
                                             , ByRef DatapointSegmentWise As WallAnalysis.RetainingWall _
                                             , ByRef gi As CountryLookup.ProjectModel)

        'Note this only applies to surfaces that are horizontal
        Dim Theta1 As Double = (90 - wv.Walls(0).Stages(0).STRIP_BETA) * (Math.PI / 2) / 90
        ' Side is -1 for loads left of the wall; -Side * k then adds positive values to the active
        ' springs. Right-side loads add negative values to the passive springs.
        Dim Side As Double = 1
        Dim XXC, COSTheta, YCOS, YSin As Double

        ' The soil is sampled a BinaryResources depth below the load elevation.
        If kCH <> 0 Then
            'Determine the active soil
            Dim Soil As EarthPressure.SoilLayer2 = UnitConversions.SoilAt_XYZ_DS(IEP, Q.XPosition, Q.ZPositions(IEP) - BinaryResources.GetDouble(241), wv _
                                                                                 , gi.Borings(wv.BoringIndex), gi.Sleeves, OCR_, True _
                                                                                 , wv.UseCustomLineMode, False, False, gi.Slabs, gi, 0)
            Theta1 = Soil.FrictionAngle
        End If

        ' Example: θ 60° gives slopes -1.732 and -3.732. A load 3 left of the wall at elevation 10
        ' gives YCOS ≈ 4.80 and YSin ≈ -1.20, a band about 6 thick.
        XXC = -Math.Tan(Theta1)
        COSTheta = -Math.Tan(Math.PI / 4 + Theta1 / 2)

        If Q.XPosition < SB.RES.x Then

            'Left (lower elevation)
            YCOS = Q.ZPositions(IEP) + XXC * (SB.RES.x - Q.XPosition)
            YSin = Q.ZPositions(IEP) + COSTheta * (SB.RES.x - Q.XPosition)
            Side = -1
        ElseIf Q.XPosition > WL.RightSurface(0).X Then

            'Right
            YCOS = Q.ZPositions(IEP) - XXC * (WL.RightSurface(0).X - Q.XPosition)
            YSin = Q.ZPositions(IEP) - COSTheta * (WL.RightSurface(0).X - Q.XPosition)
            Side = 1

        Else

            Exit Sub

        End If
        ' A band whose top is at or below the active wall bottom has no effect.
        If YCOS <= WL.WallBottomActive Then Exit Sub

        ' The band top is capped at the higher of the ground levels at the wall on the two sides.
        Dim AnsweringYCOS As Double = Math.Max(WL.LeftSurface(WL.LeftSurface.GetUpperBound(0)).Y, WL.RightSurface(0).Y)
        Dim MajorStepCollapse As Double = YCOS - YSin
        YCOS = Math.Min(YCOS, AnsweringYCOS)
        ' When the cap pushes the top below the bottom, the bottom is moved to keep the original
        ' thickness. Example: band 8 to 5, top capped to 4, bottom becomes 1.
        If YSin >= YCOS Then YSin = YCOS - MajorStepCollapse

        If MajorStepCollapse <= 0 Then Exit Sub

        'This iteration is restricted to the triangular distribution
        Dim J_ As Integer = WallDesign.Find_iAtEL(SB, YCOS)
        ' Jz3 is the band's bottom node, limited by the active wall bottom.
        Dim Jz3 As Integer

        If YSin >= WL.WallBottomActive Then
            Jz3 = WallDesign.Find_iAtEL(SB, YSin)
        Else
            Jz3 = WallDesign.Find_iAtEL(SB, WL.WallBottomActive)
        End If

        ' Both spring sets on the chosen side receive the same triangular pressure, into
        ' SurchargeK and SurchargeL.
        If Side < 0 Then
            For I = J_ To Jz3
                SB.SurchargeK(I, IEP) += -Side * k * LineLoad_TrigPressSpring(Q.PzLoads(IEP), YCOS, YSin, SB.RES.EL(I), SB.ActiveSpringsA(I), IEP, DatapointSegmentWise)
                SB.SurchargeL(I, IEP) += -Side * k * LineLoad_TrigPressSpring(Q.PzLoads(IEP), YCOS, YSin, SB.RES.EL(I), SB.ActiveSpringsB(I), IEP, DatapointSegmentWise)
            Next
            Exit Sub
        End If
        For I = J_ To Jz3
            SB.SurchargeK(I, IEP) += -Side * k * LineLoad_TrigPressSpring(Q.PzLoads(IEP), YCOS, YSin, SB.RES.EL(I), SB.PassiveSpringsA(I), IEP, DatapointSegmentWise)
            SB.SurchargeL(I, IEP) += -Side * k * LineLoad_TrigPressSpring(Q.PzLoads(IEP), YCOS, YSin, SB.RES.EL(I), SB.PassiveSpringsB(I), IEP, DatapointSegmentWise)
        Next

    End Sub

    ''' <summary>
    ''' Triangular pressure at elevation elev_elv within the band from YTL to YTR: zero at both ends
    ''' and peak SZ at mid-height. The area under the triangle is Pressure * √Ka. Example: Pressure
    ''' 10, Ka 0.25 and a band 2 thick give peak 5 and total 0.5 * 2 * 5 = 5.
    ''' </summary>
    Private Function LineLoad_TrigPressSpring(ByRef Pressure As Double _
                                      , ByRef YTR As Double _
                                      , ByRef YTL As Double _
                                      , ByRef elev_elv As Double _
                                      , ByRef EP_ As SoilMath.SoilData2 _
                                      , ByRef IEP As Integer _
                                      , ByRef DataPointSegmentWise As WallAnalysis.RetainingWall) As Double
        Dim Ka As Double
        If elev_elv >= YTR Then
            LineLoad_TrigPressSpring = 0
        ElseIf elev_elv <= YTL Then
            LineLoad_TrigPressSpring = 0
        Else
            Dim Delta As Double = SoilSpringSetup.Return_ActiveWallFrictionDeltaRAD(DataPointSegmentWise, EP_.VoidRatio(IEP))
            If Delta <> 0 Then
                Ka = EarthPressure.Coulomb_Ka(EP_.VoidRatio(IEP), BinaryResources.GetDouble(12), 0 _
                                        , Delta, True, True)
            Else
                Ka = EarthPressure.Rankine_Ka(EP_.VoidRatio(IEP), True)
            End If
            ' Ka comes from the same Coulomb/Rankine choice as SurchargeOnSpringFromKaSV.
            Dim SZ As Double = 2 * Pressure * Math.Sqrt(Ka) / (YTR - YTL)
            Dim Yavg As Double = 0.5 * (YTR + YTL)
            ' Above mid-height, pressure falls linearly to zero at the top; below it, linearly to
            ' zero at the bottom.
            If elev_elv >= Yavg Then
                LineLoad_TrigPressSpring = 2 * (YTR - elev_elv) / (YTR - YTL) * SZ
            Else
                LineLoad_TrigPressSpring = 2 * (elev_elv - YTL) / (YTR - YTL) * SZ
            End If
        End If
    End Function
    ''' <summary>
    ''' Projects the strip down along 45° + φ/2 lines to a horizontal rectangle against the wall.
    ''' Its loads are scaled by old width / new width so the total force is kept. Vertical stress
    ''' from that rectangle comes from SoilSpringSetup.SZ_StripLoad, times k, at nodes from the
    ''' rectangle's elevation down to the wall bottom, and is then turned into spring loads.
    ''' </summary>
    Public Sub StripSurcharge_ElasticToVerticalThenKa(ByRef S As Surcharge _
                                            , ByRef STG As Integer _
                                            , ByRef SB As WallAnalysis.WallSolver _
                                            , ByRef WL As StageListHelpers.StageSettings _
                                            , ByRef k As Double _
                                            , ByRef wv As SummaryTableBuilder.DesignSection _
                                            , ByRef custloaddist As BoringHelpers.Boring _
                                            , ByRef BoringList As List(Of EarthPressure.SoilLayer2) _
                                            , ByRef OCR_ As SoilCodeDefaults.SoilCodeSet _
                                            , ByRef DatapointSegmentWise As WallAnalysis.RetainingWall _
                                            , ByRef gi As CountryLookup.ProjectModel)

        ' k = 0 turns the strip off; inactive or on-wall strips add nothing either.
        If k = 0 Then Exit Sub
        If Not S.IsActive(STG) Then Exit Sub

        'First see if the strip X1 or X2 cross the wall
        If S.IsOnWall Then Exit Sub

        'This splits the strip surcharge into an elastic and gravity based approach
        Dim custloadcopy As New Surcharge
        ' Work happens on a copy, so S keeps its geometry and loads.
        S.Copy(custloadcopy)

        Dim ELV As Integer = SB.RES.EL.GetUpperBound(0)
        Dim SVL(ELV) As Double
        Dim SVLINC(ELV) As Double
        Dim SVR(ELV) As Double
        Dim SVRINC(ELV) As Double

        ' The soil at each end gives the friction angle for the projection line.
        Dim LeftBoring As EarthPressure.SoilLayer2 = UnitConversions.SoilAt_XYZ_DS(STG, S.GetX(0), S.GetZ(0, STG), wv, custloaddist, BoringList, OCR_ _
                                                                                   , True, wv.UseCustomLineMode, False, False, gi.Slabs, gi, 0)
        Dim RightBoring As EarthPressure.SoilLayer2 = UnitConversions.SoilAt_XYZ_DS(STG, S.GetX(1), S.GetZ(1, STG), wv, custloaddist, BoringList, OCR_ _
                                                                                    , True, wv.UseCustomLineMode, False, False, gi.Slabs, gi, 0)

        Dim X1New, X2New, Z1New, Z2New As Double
        Dim IncludeHorizontalLoadDistribution_BoundedBySupports As Boolean
        Dim yv As GraphDrawing2.DataPoint

        ' For a strip starting at or left of the wall x, the far edge's line down to the wall sets
        ' the rectangle elevation, and the near edge's line down to that elevation sets the
        ' rectangle's other side.
        If S.GetX(0) <= SB.RES.x Then
            Z2New = S.GetZ(0, STG) - Math.Tan(Math.PI / 4 + RightBoring.FrictionAngle / 2) * (SB.RES.x - S.GetX(0))
            X2New = SB.RES.x
            X1New = S.GetX(1) - (S.GetZ(1, STG) - Z2New) / Math.Tan(Math.PI / 4 + LeftBoring.FrictionAngle / 2)
            Z1New = Z2New
            IncludeHorizontalLoadDistribution_BoundedBySupports = True
            yv.X = SB.RES.x
        Else
            ' Mirror case for a strip on the right, measured from the first right-surface point.
            Z1New = S.GetZ(1, STG) - Math.Tan(Math.PI / 4 + LeftBoring.FrictionAngle / 2) * (S.GetX(1) - WL.RightSurface(0).X)
            X1New = SB.RES.x
            X2New = S.GetX(0) + (S.GetZ(0, STG) - Z1New) / Math.Tan(Math.PI / 4 + RightBoring.FrictionAngle / 2)
            Z2New = Z1New
            yv.X = WL.RightSurface(0).X
        End If

        Dim NewWidth As Double = X2New - X1New
        ' A rectangle at or below the active wall bottom adds nothing.
        If Z1New <= WL.WallBottomActive Then Exit Sub

        'Fix the y and x coordinates to make the rectangle values
        custloadcopy.X1 = X1New
        custloadcopy.X2 = X2New
        custloadcopy.SetZ(0, Z1New, STG)
        custloadcopy.SetZ(1, Z2New, STG)

        ' Example: a load of 10 on a 2-wide strip spread over a new width of 5 becomes 4.
        custloadcopy.Stages(STG).qZ1 = S.GetStageZ(0, STG) * (S.GetX(1) - S.GetX(0)) / NewWidth
        custloadcopy.Stages(STG).qZ2 = S.GetStageZ(1, STG) * (S.GetX(1) - S.GetX(0)) / NewWidth

        ' STG1 is the node at the rectangle elevation and WB the node at the wall bottom; only
        ' nodes in between receive stress.
        Dim STG1 As Integer = WallDesign.Find_iAtEL(SB, Z1New)
        Dim WB As Integer = WallDesign.Find_iAtEL(SB, WL.WallBottomActive)

        'Define an artificial geometry around the rectangular area that is retained
        custloadcopy.IsSurface = False
        ' Flat temporary surfaces sit a BinaryResources offset above the higher of the rectangle
        ' elevation and node STG1, so SZ_StripLoad sees horizontal ground over the rectangle.
        Dim GravSoil As StageListHelpers.StageSettings = New StageListHelpers.StageSettings
        ReDim GravSoil.LeftSurface(2)
        ReDim GravSoil.RightSurface(2)
        GravSoil.LeftSurface(0).X = WL.LeftSurface(0).X
        GravSoil.LeftSurface(1).X = WL.LeftSurface(WL.LeftSurface.GetUpperBound(0)).X
        GravSoil.LeftSurface(0).Y = Math.Max(Z1New, SB.RES.EL(STG1)) + BinaryResources.GetDouble(480)
        GravSoil.LeftSurface(1).Y = GravSoil.LeftSurface(0).Y
        GravSoil.RightSurface(0).Y = GravSoil.LeftSurface(0).Y
        GravSoil.RightSurface(1).Y = GravSoil.LeftSurface(0).Y
        GravSoil.RightSurface(0).X = WL.RightSurface(0).X
        GravSoil.RightSurface(1).X = WL.RightSurface(WL.RightSurface.GetUpperBound(0)).X

        ' Left strips write the SVL/SVR arrays; right strips write the increment arrays instead.
        If IncludeHorizontalLoadDistribution_BoundedBySupports Then
            For I = STG1 To WB
                yv.Y = SB.RES.EL(I)
                SVL(I) = k * SoilSpringSetup.SZ_StripLoad(custloadcopy, STG, yv, SB.PressureAv(I), True, GravSoil, DatapointSegmentWise, gi)
                SVR(I) = k * SoilSpringSetup.SZ_StripLoad(custloadcopy, STG, yv, SB.PressureAu(I), True, GravSoil, DatapointSegmentWise, gi)
            Next I
            ' The right-hand value at the rectangle's own node is cleared.
            SVR(STG1) = 0
        Else
            For I = STG1 To WB
                yv.Y = SB.RES.EL(I)
                SVLINC(I) = k * SoilSpringSetup.SZ_StripLoad(custloadcopy, STG, yv, SB.PressureAv(I), True, GravSoil, DatapointSegmentWise, gi)
                SVRINC(I) = k * SoilSpringSetup.SZ_StripLoad(custloadcopy, STG, yv, SB.PressureAu(I), True, GravSoil, DatapointSegmentWise, gi)
            Next I

            SVRINC(STG1) = 0

        End If
        ' Converts only nodes STG1 to WB.
        Call Surcharge_ApplySVE_toQ(SB, STG, WL, SVL, SVR, SVLINC, SVRINC, STG1, WB, DatapointSegmentWise)
    End Sub
    ''' <summary>
    ''' For each node from STG1 to WB, adds spring loads from vertical stress. SVL acts on active
    ''' springs A and SVLINC on active springs B, added to SurchargeK and SurchargeL; SVR and SVRINC
    ''' act on passive springs A and B and are subtracted. Everything is added to existing values,
    ''' so loads from several surcharges accumulate.
    ''' </summary>
    Public Sub Surcharge_ApplySVE_toQ(ByRef SB As WallAnalysis.WallSolver _
                                     , ByRef IEP As Integer _
                                     , ByRef WL As StageListHelpers.StageSettings _
                                     , ByRef SVLINC() As Double _
                                     , ByRef SVL() As Double _
                                     , ByRef SVRINC() As Double _
                                     , ByRef SVR() As Double _
                                     , ByRef STG1 As Integer _
                                     , ByRef WB As Integer _
                                     , ByRef DataPoints_SEGMENTWISE As WallAnalysis.RetainingWall)

        ' EarthPressureMethod 1 uses Ko for every spring.
        If WL.EarthPressureMethod = 1 Then
            For J = STG1 To WB
                SB.SurchargeK(J, IEP) += SurchargeOnSpringFromKoSV(SB.ActiveSpringsA(J), IEP, SVL(J), DataPoints_SEGMENTWISE)
                SB.SurchargeL(J, IEP) += SurchargeOnSpringFromKoSV(SB.ActiveSpringsB(J), IEP, SVLINC(J), DataPoints_SEGMENTWISE)
                SB.SurchargeK(J, IEP) += -SurchargeOnSpringFromKoSV(SB.PassiveSpringsA(J), IEP, SVR(J), DataPoints_SEGMENTWISE)
                SB.SurchargeL(J, IEP) += -SurchargeOnSpringFromKoSV(SB.PassiveSpringsB(J), IEP, SVRINC(J), DataPoints_SEGMENTWISE)
            Next J
            Exit Sub
        End If
        ' The method matching a BinaryResources code uses the Ka-Ko blend weighted by WL.KoWeight.
        If WL.EarthPressureMethod = BinaryResources.GetInt(19) Then
            For J = STG1 To WB
                SB.SurchargeK(J, IEP) += SurchargeOnSpringFromKaKoSV(SB.ActiveSpringsA(J), IEP, SVL(J), DataPoints_SEGMENTWISE, WL)
                SB.SurchargeL(J, IEP) += SurchargeOnSpringFromKaKoSV(SB.ActiveSpringsB(J), IEP, SVLINC(J), DataPoints_SEGMENTWISE, WL)
                SB.SurchargeK(J, IEP) += -SurchargeOnSpringFromKaKoSV(SB.PassiveSpringsA(J), IEP, SVR(J), DataPoints_SEGMENTWISE, WL)
                SB.SurchargeL(J, IEP) += -SurchargeOnSpringFromKaKoSV(SB.PassiveSpringsB(J), IEP, SVRINC(J), DataPoints_SEGMENTWISE, WL)
            Next J
            Exit Sub
        End If
        ' Every other method uses Ka.
        For J = STG1 To WB
            SB.SurchargeK(J, IEP) += SurchargeOnSpringFromKaSV(SB.ActiveSpringsA(J), IEP, SVL(J), DataPoints_SEGMENTWISE)
            SB.SurchargeL(J, IEP) += SurchargeOnSpringFromKaSV(SB.ActiveSpringsB(J), IEP, SVLINC(J), DataPoints_SEGMENTWISE)
            SB.SurchargeK(J, IEP) += -SurchargeOnSpringFromKaSV(SB.PassiveSpringsA(J), IEP, SVR(J), DataPoints_SEGMENTWISE)
            SB.SurchargeL(J, IEP) += -SurchargeOnSpringFromKaSV(SB.PassiveSpringsB(J), IEP, SVRINC(J), DataPoints_SEGMENTWISE)
        Next J
    End Sub
    ''' <summary>
    ''' Converts the four arrays over every node, 0 to the last elevation index, passing them in the
    ''' order SVL, SVLINc, SVR, SVRINC.
    ''' </summary>
    Public Sub SurchargeApplyLateralFromVertical(ByRef SB As WallAnalysis.WallSolver _
                                 , ByRef IEP As Integer _
                                 , ByRef WL As StageListHelpers.StageSettings _
                                 , ByRef SVLINc() As Double _
                                 , ByRef SVL() As Double _
                                 , ByRef SVRINC() As Double _
                                 , ByRef SVR() As Double _
                                 , ByRef DataPoints_SEGMENTWISE As WallAnalysis.RetainingWall)
        Dim nOUT As Integer = SB.RES.EL.GetUpperBound(0)
        Surcharge_ApplySVE_toQ(SB, IEP, WL, SVL, SVLINc, SVR, SVRINC, 0, nOUT, DataPoints_SEGMENTWISE)
    End Sub

    ''' <summary>
    ''' Applies a strip with the CIRIA method. The strip edge nearer the wall and its distance from
    ''' the wall face give the depths da and dcd and the pressure PN from FootingModule.Footing.
    ''' CIRIA_SetSVinc then spreads the pressure between those depths into the left or right arrays,
    ''' and the arrays are converted into spring loads.
    ''' </summary>
    Public Sub StripSurcharge_CiriaSP95_1993_MEthod(ByRef IEP As Integer _
                                                    , ByRef SB As WallAnalysis.WallSolver _
                                                    , ByRef wv As SummaryTableBuilder.DesignSection _
                                                    , ByRef wl As StageListHelpers.StageSettings _
                                                    , ByRef S As Surcharge _
                                                    , ByRef OCR_ As SoilCodeDefaults.SoilCodeSet _
                                                    , ByRef BoringList As List(Of EarthPressure.SoilLayer2) _
                                                    , ByRef k As Double _
                                                    , ByRef DataPoints_SEGMENTWISE As WallAnalysis.RetainingWall _
                                                    , ByRef gi As CountryLookup.ProjectModel)

        'Tasks
        '1) determine the structure depth
        '2) increase pressures along the remainder of the embankment

        Dim X1 As Double = S.GetX(1)
        ' By default the strip is taken as left of the wall: end 1 is the near edge, and Z2 is the
        ' far edge's elevation.
        Dim Z1 As Double = S.GetZ(1, IEP)
        Dim Z2 As Double = S.GetZ(0, IEP)

        ' The end stage loads are held in Ka, KaCO and K0 and passed to the CIRIA routines as
        ' given.
        Dim Ka As Double = S.GetStageZ(1, IEP)
        Dim KaCO As Double = S.GetStageZ(0, IEP)
        Dim K0 As Double = S.GetStageZ(1, IEP)
        Dim BaseWidth As Double = SB.RES.x
        Dim MONEY As Double = Math.Abs(S.GetX(1) - S.GetX(0))
        Dim ElevRIM As Integer = -1

        'Does this overlap the wall
        If S.GetX(0) > SB.RES.x Then
            ' A strip starting right of the wall swaps to end 0 as the near edge, measures from
            ' the first right-surface point, and sets ElevRIM to 1 so the right arrays are filled.
            X1 = S.GetX(0)
            Z1 = S.GetZ(0, IEP)
            Z2 = S.GetZ(1, IEP)
            K0 = S.GetStageZ(0, IEP)
            BaseWidth = wl.RightSurface(0).X
            ElevRIM = 1
            KaCO = S.GetStageZ(1, IEP)
            Ka = S.GetStageZ(0, IEP)
        End If

        'Distance to non overlapping part of the wall
        Dim WIDTH As Double = Math.Abs(BaseWidth - X1)

        'Returns the soil at (x1, Z1)
        Dim LO As EarthPressure.SoilLayer2 = wv.SoilAt_XYZ_DS(IEP, X1, Z1 - BinaryResources.GetDouble(241), BoringList, OCR_, True, False, False, gi.Slabs, gi.Borings, gi)
        ' The soil is sampled a BinaryResources depth below the near edge; its friction angle
        ' feeds every CIRIA depth and pressure.
        Dim varSM_Pi As New FootingModule.Footing(False)
        Dim da As Double = varSM_Pi.CIRIA_METHOD_depthA(WIDTH, LO.FrictionAngle)

        ' For a sloped strip, the effective width shrinks by the elevation difference times
        ' cos(45° + φ/2), but not below a BinaryResources minimum.
        If Z2 <> Z1 Then
            Dim LP As Double = Z2 - Z1
            MONEY -= LP * Math.Cos(Math.PI / 4 + LO.FrictionAngle / 2)
            MONEY = Math.Max(MONEY, BinaryResources.GetDouble(16))  'only applied to slopes
        End If

        ' The CD depth depends on the distance to the wall, the effective width and φ; PN also
        ' uses K0 and both depths.
        Dim dcd As Double = CDbl(varSM_Pi.CIRIA_METHOD_depthCD(WIDTH, MONEY, LO.FrictionAngle))
        Dim PN_Doted As Double = varSM_Pi.CIRIA_Pn_Footing_Svo(K0, WIDTH, MONEY, da, dcd, LO.FrictionAngle)

        'Scale this pressure down for the angle through which the strip is applied
        If k <> 1 Then PN_Doted = PN_Doted * k

        Call wv.GroundElev(IEP, ElevRIM)

        ' Depths are converted to elevations below the near edge.
        Dim ZdA As Double = Z1 - da
        Dim ZdCD As Double = Z1 - dcd

        Dim nOUT As Integer = SB.RES.EL.GetUpperBound(0)
        Dim SVLINC(nOUT) As Double
        Dim SVL(nOUT) As Double
        Dim SVRINC(nOUT) As Double
        Dim SVR(nOUT) As Double

        ' When the end loads differ, the overload that also takes both loads is used; otherwise
        ' the plain one.
        If Ka <> KaCO Then
            If ElevRIM <= 0 Then
                Call varSM_Pi.CIRIA_SetSVinc(SB, SVLINC, SVL, ZdA, ZdCD, PN_Doted, Ka, KaCO)
            Else
                Call varSM_Pi.CIRIA_SetSVinc(SB, SVRINC, SVR, ZdA, ZdCD, PN_Doted, Ka, KaCO)
            End If
        Else
            If ElevRIM <= 0 Then
                Call varSM_Pi.CIRIA_SetSVinc(SB, SVLINC, SVL, ZdA, ZdCD, PN_Doted)
            Else
                Call varSM_Pi.CIRIA_SetSVinc(SB, SVRINC, SVR, ZdA, ZdCD, PN_Doted)
            End If
        End If

        ' The filled arrays become spring loads over all nodes.
        Call SurchargeApplyLateralFromVertical(SB, IEP, wl, SVLINC, SVL, SVRINC, SVR, DataPoints_SEGMENTWISE)

    End Sub


End Module
