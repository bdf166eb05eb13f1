Partial Module AnchorModule
    Partial Public Class SoilReinforcement


        'Geometria ---------------------------------------------------------
        '------------------------------------------------------------------

        'Αποτελέσματα


        'Αναλυση


        Public Sub ReadXML(ByRef xmlNodeList As Xml.XmlNodeList)
            ' Assigns each recognised child element to its property and converts InnerText
            ' implicitly. Unrecognised elements are ignored, and properties with no matching
            ' element keep their current values.
            For Each xmlNode As Xml.XmlNode In xmlNodeList
                Select Case xmlNode.LocalName
                    Case "Name"
                        Name = xmlNode.InnerText
                    ' Name, Index, A and C are matched as literal strings, and the rest against
                    ' members of gh. Each must equal the element name that WriteToXML writes.
                    Case gh.Type
                        Type = xmlNode.InnerText
                    Case gh.Lfree
                        Lfree = xmlNode.InnerText
                    Case gh.Lfix
                        Lfix = xmlNode.InnerText
                    Case gh.Angle
                        Angle = xmlNode.InnerText
                    Case gh.IsContinuous
                        IsContinuous = xmlNode.InnerText
                    Case gh.IsPermanent
                        IsPermanent = xmlNode.InnerText
                    Case gh.UsePercentageLoss
                        UsePercentageLoss = xmlNode.InnerText
                    Case gh.IncludeCohesion
                        IncludeCohesion = xmlNode.InnerText
                    Case gh.AdhesionF
                        AdhesionF = xmlNode.InnerText
                    Case "Index"
                        Index = xmlNode.InnerText
                    Case "A"
                        Area = xmlNode.InnerText
                    Case "C"
                        Coefficient = xmlNode.InnerText
                    Case gh.b_Geo
                        GeoFactor = xmlNode.InnerText
                    Case gh.X
                        HeadX = xmlNode.InnerText
                    Case gh.Z
                        HeadZ = xmlNode.InnerText
                    Case gh.X1
                        FirstPointX = xmlNode.InnerText
                    Case gh.Z1
                        FirstPointZ = xmlNode.InnerText
                    Case gh.X2
                        EndPointX = xmlNode.InnerText
                    Case gh.Z2
                        EndPointZ = xmlNode.InnerText
                    Case gh.nDIV
                        nDIV = xmlNode.InnerText
                    Case gh.DL
                        DesignLoad = xmlNode.InnerText
                    Case gh.S
                        Spacing = xmlNode.InnerText
                    Case gh.FacingStrength
                        FacingStrength = xmlNode.InnerText
                    Case gh.IsActive
                        ' The target field is passed ByRef so the reader can assign the array into
                        ' this object.
                        XmlStore.ReadBooleanArrayFromXML(xmlNode, IsActive)
                    Case gh.RF_I
                        XmlStore.ReadDoubleArrayFromXML(xmlNode, ReinforcementForceI)
                    Case gh.RF_C
                        XmlStore.ReadDoubleArrayFromXML(xmlNode, ReinforcementForceC)
                    Case gh.RF_D
                        XmlStore.ReadDoubleArrayFromXML(xmlNode, ReinforcementForceD)
                    Case gh.UseCapacityLoss
                        XmlStore.ReadBooleanArrayFromXML(xmlNode, UseCapacityLoss)
                    Case gh.CapLoss
                        XmlStore.ReadDoubleArrayFromXML(xmlNode, CapLoss)
                    Case gh.UseCustomCap
                        XmlStore.ReadBooleanArrayFromXML(xmlNode, UseCustomCap)
                    Case gh.CustomCap
                        XmlStore.ReadDoubleArrayFromXML(xmlNode, CustomCap)
                End Select
            Next
        End Sub


        ''' <summary>
        ''' n is an upper bound, giving n+1 stages. Preserve keeps existing entries up to the new
        ''' bound, new entries start as False or 0, and a smaller n drops the trailing stages. The
        ''' three force arrays are resized here too, so all eight per-stage arrays stay
        ''' index-aligned.
        ''' </summary>
        Public Sub RedimInputParameters(ByVal n As Integer)
            ReDim Preserve IsActive(n)
            ReDim Preserve CustomCap(n)
            ReDim Preserve CapLoss(n)
            ReDim Preserve ReinforcementForceI(n)
            ReDim Preserve ReinforcementForceC(n)
            ReDim Preserve ReinforcementForceD(n)
            ReDim Preserve UseCapacityLoss(n)
            ReDim Preserve UseCustomCap(n)
        End Sub

        ''' <summary>
        ''' Allocates new zero-filled two-dimensional arrays of (nActStg+1) by (m+1) and discards
        ''' any earlier contents.
        ''' </summary>
        Public Sub ResetSkinElementResults(ByRef m As Integer, ByRef nActStg As Integer)
            Moduli = New Double(nActStg, m) {}
            AccumulatedForce = New Double(nActStg, m) {}
            ConstraintMatrix = New Double(nActStg, m) {}
            DampingMatrix = New Double(nActStg, m) {}
            SkinSupportValues = New Double(nActStg, m) {}
            FrictionRatios = New Double(nActStg, m) {}
            CohesionNodes = New Double(nActStg, m) {}
            SkinUndrainedStrength = New Double(nActStg, m) {}
        End Sub
        ''' <summary>
        ''' Resizes the result arrays to upper bound n. A plain ReDim clears earlier values to
        ''' defaults, but BondStress uses Preserve and so keeps its existing entries up to n.
        ''' </summary>
        Public Sub ResetResults(ByVal n As Integer)
            ReDim AxialForce(n)
            ReDim HorizontalForces(n)
            ReDim Preserve BondStress(n)

            ReDim BendingMoments(n)
            ReDim DeformedZs(n)
            ReDim AxialForces(n)
            ReDim DisplacedXs(n)
            ReDim DisplacedZs(n)
            ReDim Deflections(n)
            ReDim Codes(n)
            ReDim StressCheck(n)
            ReDim BendingStress(n)
            ReDim AxialStress(n)
            ReDim Pall(n)
            ReDim Pult(n)
            ReDim PallSTR(n)
            ReDim PallGEO(n)
            ReDim PultSTR(n)
            ReDim PultGEO(n)
            ReDim FactorOfSafetyGeo(n)
        End Sub

        ''' <summary>
        ''' Sets IsActive over the inclusive range st..Ed. With SetFromBeginning the range is
        ''' widened to every stage, whatever st and Ed were passed. Val is only read.
        ''' </summary>
        Public Sub SetActiveFrom(ByVal st As Integer, ByVal Ed As Integer, ByRef Val As Boolean, ByVal SetFromBeginning As Boolean)
            If SetFromBeginning = True Then
                st = 0
                Ed = IsActive.GetUpperBound(0)
            End If
            ' An index outside IsActive raises inside the loop and is caught. Entries before the
            ' bad index keep the new value, and the rest are left unchanged.
            Try
                For i As Integer = st To Ed
                    IsActive(i) = Val
                Next
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Appends one stage. With IsActive bounds 0..3, nStg is 4, the arrays grow to 0..4 and
        ''' stage 3's inputs are copied into stage 4. The force arrays are only resized, so the new
        ''' stage's forces start at 0.
        ''' </summary>
        Public Sub AddStage()
            Dim nStg As Integer = IsActive.GetUpperBound(0) + 1
            RedimInputParameters(nStg)
            Dim nStgp As Integer = nStg - 1
            CopyStageInput(nStgp, nStg)
        End Sub

        ''' <summary>
        ''' Calls Array_RemoveItem with the same StageNo on each of the eight per-stage arrays so
        ''' they stay index-aligned.
        ''' </summary>
        Public Sub DeleteStage(ByRef StageNo As Integer)
            Array_RemoveItem(IsActive, StageNo)
            Array_RemoveItem(CustomCap, StageNo)
            Array_RemoveItem(ReinforcementForceI, StageNo)
            Array_RemoveItem(ReinforcementForceC, StageNo)
            Array_RemoveItem(ReinforcementForceD, StageNo)
            Array_RemoveItem(CapLoss, StageNo)
            Array_RemoveItem(UseCapacityLoss, StageNo)
            Array_RemoveItem(UseCustomCap, StageNo)
        End Sub

        ''' <summary>
        ''' Makes room at StageNo by appending a stage and then shifting inputs up one slot, working
        ''' downward from the end so each value is moved before it is overwritten. Example with
        ''' bounds 0..3 and StageNo 1: after AddStage the bounds are 0..4, then stage 4 takes stage
        ''' 3's inputs, 3 takes 2's and 2 takes 1's, leaving stages 1 and 2 with identical inputs.
        ''' </summary>
        Public Sub InsertStage(ByRef StageNo As Object)
            AddStage()
            Dim nStg As Integer = IsActive.GetUpperBound(0)
            Try
                For i As Integer = nStg To StageNo + 1 Step -1
                    Dim j As Integer = i - 1
                    CopyStageInput(j, i)
                Next
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Copies only the five input arrays and leaves the force arrays untouched.
        ''' </summary>
        Public Sub CopyStageInput(ByRef istg As Integer, ByRef jstg As Integer)
            IsActive(jstg) = IsActive(istg)
            CustomCap(jstg) = CustomCap(istg)
            CapLoss(jstg) = CapLoss(istg)
            UseCapacityLoss(jstg) = UseCapacityLoss(istg)
            UseCustomCap(jstg) = UseCustomCap(istg)
        End Sub

        ''' <summary>
        ''' Computes the inclination in degrees from the horizontal offset between the head and the
        ''' end point, divided by Lfix, and rounds it to two decimals. Example: HeadX − EndPointX =
        ''' 5 and Lfix = 10 give Acos(0.5), which is 60.00. A ratio outside −1..1, or Lfix = 0,
        ''' makes Math.Acos return NaN.
        ''' </summary>
        Public Sub SetAngle()
            Angle = Math.Acos((HeadX - EndPointX) / Lfix)
            Angle *= (180 / Math.PI)
            Angle = Math.Round(Angle, 2)
        End Sub
        ''' <summary>
        ''' Returns the straight-line distance from the head to the end point and ignores the first
        ''' point. For example, offsets of 3 in X and 4 in Z give 5.
        ''' </summary>
        Public Function CalcLtotal() As Double
            Dim LL As Double = Math.Sqrt((HeadX - EndPointX) ^ 2 + (HeadZ - EndPointZ) ^ 2)
            Return LL
        End Function

    End Class

End Module
