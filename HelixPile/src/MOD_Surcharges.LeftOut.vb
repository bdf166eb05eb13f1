' Holds a surcharge load defined between two horizontal points, X1 and X2, with per-stage load
' intensities and elevations kept in the list Q of SurchargeStageParameters. Stage lookups clamp
' the requested stage to the last stored entry. When Q is empty, lookups fall back to the
' surcharge-level values or to zero. CreateStages, RedimPreserveStages or ReadFromXML must fill Q
' before SetZ, AddStage or CopyStage are used, because those index Q directly. The rest of the
' code deep-copies surcharges, writes them to XML and reads them back, converts units, shifts them
' and reverses their endpoint order.
Partial Module MOD_Surcharges
    Public Class Surcharge
        Public Name As String
        Public X1 As Double
        Public X2 As Double
        Public Z1 As Double
        Public Z2 As Double
        Public L1 As Double
        Public L2 As Double
        Public DetectPath As New PathDetection.PathShape(0, 0, 0, 0)
        Public IsPermanent As Boolean
        Public Type As Integer
        Public LoadIsULT As Boolean
        Public IsSameAllStages As Boolean
        Public LoadIsRelativeToPile As Boolean
        Public WallIndex As Integer
        ''' <summary>
        ''' One entry per stage, where the list index is the stage number. A stage beyond the last
        ''' entry reads the last entry, so trailing stages need not be stored.
        ''' </summary>
        Public Q As New List(Of SurchargeStageParameters)
        Public IsOnWall As Boolean
        Public KeepBehindWall As Boolean
        Public XkeepBack As Double
        Public CutOffAboveElevation As Boolean
        Public IsSurface As Boolean
        Public IsElastic As Boolean
        Public Sub New()
        End Sub
        ''' <summary>
        ''' Index 0 selects X1, and every other index, including negatives, selects X2.
        ''' </summary>
        Public Sub SetX(ByRef indx As Integer, ByRef Xval As Double)
            If indx = 0 Then
                X1 = Xval
            Else
                X2 = Xval
            End If
        End Sub

        ''' <summary>
        ''' Writes into stage MyN's own Z values, not the surcharge-level Z1/Z2. Unlike z(), MyN is
        ''' not clamped, so it must be an existing index in Q.
        ''' </summary>
        Public Sub SetZ(ByRef indx As Integer, ByRef Zval As Double, ByRef MyN As Integer)
            If indx = 0 Then
                Q(MyN).Z1 = Zval
            Else
                Q(MyN).Z2 = Zval
            End If
        End Sub

        Public IsFieldSurcharge As Boolean
        ''' <summary>
        ''' S2 is ByRef, so a Nothing target is replaced and the caller's variable receives the new
        ''' object. Stages are copied into fresh objects, so the two surcharges share no stage
        ''' entries afterwards.
        ''' </summary>
        Public Sub Copy(ByRef S2 As Surcharge)
            If S2 Is Nothing Then S2 = New Surcharge
            S2.Name = Name
            S2.X1 = X1
            S2.X2 = X2
            S2.Z1 = Z1
            S2.Z2 = Z2
            S2.L1 = L1
            S2.L2 = L2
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
            S2.Q.Clear()
            For i As Integer = 0 To Q.Count - 1
                Dim Temp As New SurchargeStageParameters
                Q(i).Copy(Temp)
                S2.Q.Add(Temp)
            Next
        End Sub
        ''' <summary>
        ''' Stage beyond the end reads the last stage, e.g. with 3 stages MyN = 5 gives MyI = 2. An
        ''' empty Q or a negative MyN gives MyI &lt; 0, which is reported as inactive.
        ''' </summary>
        Public Function IsActive(ByRef MyN As Integer) As Boolean
            Dim MyI As Integer = Math.Min(MyN, Q.Count - 1)
            If MyI < 0 Then Return False
            Return Q(MyI).IsActive
        End Function
        ''' <summary>
        ''' Mirrors SetX: 0 returns X1, and any other value returns X2.
        ''' </summary>
        Function x(ByRef n As Integer) As Double
            Select Case n
                Case 0
                    Return X1
                Case Else
                    Return X2
            End Select
        End Function

        ''' <summary>
        ''' Elevation of endpoint i at stage MyN, clamped like IsActive. With no stages, the
        ''' surcharge-level Z1/Z2 are used. An i other than 0 or 1 leaves Val at its default of 0.
        ''' </summary>
        Function z(ByRef i As Integer, ByVal MyN As Integer) As Double
            Dim MyI As Integer = Math.Min(MyN, Q.Count - 1)
            Dim Val As Double
            Select Case i
                Case 0
                    If MyI < 0 Then
                        Val = Z1
                    Else
                        Val = Q(MyI).Z1
                    End If
                Case 1
                    If MyI < 0 Then
                        Val = Z2
                    Else
                        Val = Q(MyI).Z2
                    End If
            End Select
            Return Val
        End Function

        ''' <summary>
        ''' Horizontal load at endpoint i for stage MyN. With no usable stage the result is 0, and
        ''' an i other than 0 or 1 also yields 0.
        ''' </summary>
        Function Qx(ByRef i As Integer, ByRef MyN As Integer) As Double
            Dim MyI As Integer = Math.Min(MyN, Q.Count - 1)
            Dim Val As Double
            If MyI < 0 Then
                Val = 0
            Else
                Select Case i
                    Case 0
                        Val = Q(MyI).qX1
                    Case 1
                        Val = Q(MyI).qX2
                End Select
            End If
            Return Val
        End Function
        ''' <summary>
        ''' Same clamping and zero fallbacks as Qx, applied to the vertical load components.
        ''' </summary>
        Function Qz(ByRef i As Integer, ByRef MyN As Integer) As Double
            Dim MyI As Integer = Math.Min(MyN, Q.Count - 1)
            Dim Val As Double
            If MyI < 0 Then
                Val = 0
            Else
                Select Case i
                    Case 0
                        Val = Q(MyI).qZ1
                    Case 1
                        Val = Q(MyI).qZ2
                End Select
            End If
            Return Val
        End Function

        ''' <summary>
        ''' Numeric and Boolean values are turned into element text by implicit conversion, and
        ''' ReadFromXML reverses this by converting the text back.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef ID As String)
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
            w.WriteElementString("IsSameAllStages", IsSameAllStages)
            w.WriteElementString("LoadIsRelativeToPile", LoadIsRelativeToPile)
            w.WriteElementString("IsOnWall", IsOnWall)
            w.WriteElementString("CutOffAboveElevation", CutOffAboveElevation)
            w.WriteElementString("IsSurface", IsSurface)
            w.WriteElementString("IsElastic", IsElastic)
            w.WriteElementString("IsFieldSurcharge", IsFieldSurcharge)

            ' Nstages records the last index (Count - 1), not the count, so a surcharge with no
            ' stages writes -1.
            Dim NST As Integer = Q.Count - 1
            w.WriteElementString("Nstages", NST)
            For i As Integer = 0 To NST
                ' The stage's position is passed as its ID attribute, converted to text.
                Q(i).WriteToXML(w, i)
            Next

            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Q is cleared first and then rebuilt from the SurchargeStageParameters children in
        ''' document order. As a result, the number of stages after loading equals the number of
        ''' those elements. Unknown element names are skipped, and fields with no element keep their
        ''' current values.
        ''' </summary>
        Public Sub ReadFromXML(ByRef XL As Xml.XmlNode)
            Q.Clear()
            For Each subnode As Xml.XmlNode In XL.ChildNodes
                Select Case subnode.LocalName
                    Case "Name"
                        Name = subnode.InnerText
                    Case "Z1"
                        Z1 = subnode.InnerText
                    Case "Z2"
                        Z2 = subnode.InnerText
                    Case "X1"
                        X1 = subnode.InnerText
                    Case "X2"
                        X2 = subnode.InnerText
                    Case "L1"
                        L1 = subnode.InnerText
                    Case "L2"
                        L2 = subnode.InnerText

                    Case "WallIndex"
                        WallIndex = subnode.InnerText
                    Case "IsPermanent"
                        IsPermanent = subnode.InnerText
                    Case "Type"
                        Type = subnode.InnerText
                    Case "LoadIsULT"
                        LoadIsULT = subnode.InnerText
                    Case "IsSameAllStages"
                        IsSameAllStages = subnode.InnerText
                    Case "LoadIsRelativeToPile"
                        LoadIsRelativeToPile = subnode.InnerText
                    Case "IsOnWall"
                        IsOnWall = subnode.InnerText
                    Case "CutOffAboveElevation"
                        CutOffAboveElevation = subnode.InnerText
                    Case "IsSurface"
                        IsSurface = subnode.InnerText
                    Case "IsElastic"
                        IsElastic = subnode.InnerText
                    Case "IsFieldSurcharge"
                        IsFieldSurcharge = subnode.InnerText
                    Case "Nstages"
                        Dim Nstages As Integer = (subnode.InnerText)
                    Case "SurchargeStageParameters"
                        Dim NQ As New SurchargeStageParameters
                        NQ.ReadFromXML(subnode)
                        Q.Add(NQ)
                End Select
            Next
        End Sub
        ''' <summary>
        ''' Appends a copy of the last stage, so Q must already hold at least one entry.
        ''' </summary>
        Public Sub AddStage()
            Dim QQ As New SurchargeStageParameters
            Q(Q.Count - 1).Copy(QQ)
            Q.Add(QQ)
        End Sub
        ''' <summary>
        ''' Overwrites the existing stage i2 with the values of stage i1. Both indices must be in
        ''' range.
        ''' </summary>
        Public Sub CopyStage(ByRef i1 As Integer, ByRef i2 As Integer)
            Q(i1).Copy(Q(i2))
        End Sub
        ''' <summary>
        ''' Uses a default-constructed template, so every stage starts inactive with zero loads and
        ''' elevations.
        ''' </summary>
        Public Overloads Sub CreateStages(ByRef nST As Integer)
            Dim tempQQ As New SurchargeStageParameters
            CreateStages(nST, tempQQ)
        End Sub
        ''' <summary>
        ''' nST is the last index, not a count: nST = 2 builds 3 stages, each an independent copy of
        ''' tempQQ.
        ''' </summary>
        Public Overloads Sub CreateStages(ByRef nST As Integer, ByRef tempQQ As SurchargeStageParameters)
            Q.Clear()
            For i As Integer = 0 To nST
                Dim QQ As New SurchargeStageParameters
                tempQQ.Copy(QQ)
                Q.Add(QQ)
            Next
        End Sub
        ''' <summary>
        ''' Resizes Q to nST + 1 entries while keeping existing stages. If Q was empty, it is filled
        ''' with default stages. Surplus stages are removed from the end.
        ''' </summary>
        Public Sub RedimPreserveStages(ByRef nST As Integer)
            If Q.Count = 0 Then
                For i As Integer = 0 To nST
                    Q.Add(New SurchargeStageParameters)
                Next
            ElseIf Q.Count - 1 > nST Then
                For i As Integer = Q.Count - 1 To nST + 1 Step -1
                    Q.RemoveAt(i)
                Next
            ElseIf Q.Count - 1 < nST Then
                ' Each added stage copies the one before it, so the last existing stage carries
                ' forward. For example, with 2 stages and nST = 3, Q(2) copies Q(1) and then Q(3)
                ' copies Q(2).
                For i As Integer = Q.Count To nST
                    Q.Add(New SurchargeStageParameters)
                    Q(i - 1).Copy(Q(i))
                Next
            End If
        End Sub

        ''' <summary>
        ''' Shifts the endpoints horizontally and every stage's elevations vertically. The
        ''' surcharge-level Z1/Z2 are left unchanged.
        ''' </summary>
        Public Sub Move(DX As Double, DZ As Double)
            Dim i As Integer
            Dim NST As Integer = Q.Count - 1
            X1 += DX
            X2 += DX
            For i = 0 To NST
                Q(i).Z1 += DZ
                Q(i).Z2 += DZ
            Next

        End Sub

        ''' <summary>
        ''' Lengths and elevations are scaled by U.L, and stage load components by U.SectionModulus.
        ''' When DoRound is set, U.o and U.h are then used as the decimal places for loads and
        ''' lengths.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, DoRound As Boolean)
            Dim NST As Integer = Q.Count - 1
            Dim i As Integer
            X1 *= U.L
            X2 *= U.L
            Z1 *= U.L
            Z2 *= U.L
            L1 *= U.L
            L2 *= U.L
            For i = 0 To NST
                Q(i).qX1 *= U.SectionModulus
                Q(i).qX2 *= U.SectionModulus
                Q(i).qZ1 *= U.SectionModulus
                Q(i).qZ2 *= U.SectionModulus
                Q(i).Z1 *= U.L
                Q(i).Z2 *= U.L
            Next
            XkeepBack *= U.L
            ' Rounding runs only after every value has been scaled, so that rounding never feeds
            ' into a later multiplication.
            If DoRound = False Then Exit Sub
            For i = 0 To NST
                ' Math.Round with only a digit count rounds midpoints to the even digit.
                Q(i).qX1 = Math.Round(Q(i).qX1, U.o)
                Q(i).qX2 = Math.Round(Q(i).qX2, U.o)
                Q(i).qZ1 = Math.Round(Q(i).qZ1, U.o)
                Q(i).qZ2 = Math.Round(Q(i).qZ2, U.o)

                Q(i).Z1 = Math.Round(Q(i).Z1, U.h)
                Q(i).Z2 = Math.Round(Q(i).Z2, U.h)
            Next
            XkeepBack = Math.Round(XkeepBack, U.h)

            X1 = Math.Round(X1, U.h)
            X2 = Math.Round(X2, U.h)
            Z1 = Math.Round(Z1, U.h)
            Z2 = Math.Round(Z2, U.h)
            L1 = Math.Round(L1, U.h)
            L2 = Math.Round(L2, U.h)
        End Sub

        ''' <summary>
        ''' Reverses the endpoint order: X1/X2 swap, and in each stage the matching elevations and
        ''' both load components swap with them. This keeps each value tied to the same physical
        ''' point.
        ''' </summary>
        Public Sub Swap_Surcharge_Points()
            Dim iii As Integer
            Dim NN As Integer = (Q.Count - 1)
            GeometryHelpers.SwapValues(X1, X2)
            For iii = 0 To NN
                GeometryHelpers.SwapValues(Q(iii).Z1, Q(iii).Z2)
                GeometryHelpers.SwapValues(Q(iii).qX1, Q(iii).qX2)
                GeometryHelpers.SwapValues(Q(iii).qZ1, Q(iii).qZ2)
            Next
        End Sub
    End Class

    ''' <summary>
    ''' Values of a surcharge for one stage: whether it is active, the horizontal and vertical loads
    ''' at each endpoint, and each endpoint's elevation.
    ''' </summary>
    Public Class SurchargeStageParameters
        Public IsActive As Boolean
        Public qZ1 As Double
        Public qZ2 As Double
        Public qX1 As Double
        Public qX2 As Double
        Public Z1 As Double
        Public Z2 As Double
        Public Sub New()
        End Sub
        ''' <summary>
        ''' Like Surcharge.Copy, a Nothing target is replaced through the ByRef parameter. Copying
        ''' into an existing object overwrites all seven fields.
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
        Public Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef ID As String)
            w.WriteStartElement("SurchargeStageParameters")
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
        ''' Element text is converted to the field's type. Missing elements leave the current value
        ''' in place, and unknown elements are ignored.
        ''' </summary>
        Public Sub ReadFromXML(ByRef XL As Xml.XmlNode)
            For Each subnode As Xml.XmlNode In XL.ChildNodes
                Select Case subnode.LocalName
                    Case "IsActive"
                        IsActive = subnode.InnerText
                    Case "qZ1"
                        qZ1 = subnode.InnerText
                    Case "qZ2"
                        qZ2 = subnode.InnerText
                    Case "qX1"
                        qX1 = subnode.InnerText
                    Case "qX2"
                        qX2 = subnode.InnerText
                    Case "Z1"
                        Z1 = subnode.InnerText
                    Case "Z2"
                        Z2 = subnode.InnerText
                End Select
            Next
        End Sub
    End Class

End Module
