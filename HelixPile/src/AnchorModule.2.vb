Partial Module AnchorModule
    Partial Public Class SoilReinforcement

#Region "Properties"

#End Region

        ''' <summary>
        ''' Parses one reinforcement from delimited text, reading fields strictly in the order
        ''' below, so the order of these assignments defines the text layout. The same position
        ''' variable is passed ByRef to every GetTextToCharNew call so each read can continue from
        ''' where the previous one stopped. The string results are converted implicitly into each
        ''' property's type.
        ''' </summary>
        Public Sub FromString(ByRef position As Integer, ByRef text As String, ByRef separator As String, ByRef version As Double)

            ' Name ends at a delimiter built from BinaryResources.GetInt(24) rather than at the
            ' caller's separator. The same delimiter closes DesignLoad, the stage count and each
            ' stage's CustomCap, while every other field ends at separator.
            Name = UnitConversions.GetTextToCharNew(text, position, ChrW(BinaryResources.GetInt(24)))
            [Type] = UnitConversions.GetTextToCharNew(text, position, separator)
            Lfree = UnitConversions.GetTextToCharNew(text, position, separator)
            Lfix = UnitConversions.GetTextToCharNew(text, position, separator)
            Angle = UnitConversions.GetTextToCharNew(text, position, separator)

            Spacing = UnitConversions.GetTextToCharNew(text, position, separator)
            IsContinuous = UnitConversions.GetTextToCharNew(text, position, separator)
            IsPermanent = UnitConversions.GetTextToCharNew(text, position, separator)
            Index = UnitConversions.GetTextToCharNew(text, position, separator)

            Area = UnitConversions.GetTextToCharNew(text, position, separator)
            Coefficient = UnitConversions.GetTextToCharNew(text, position, separator)

            UsePercentageLoss = UnitConversions.GetTextToCharNew(text, position, separator)
            IncludeCohesion = UnitConversions.GetTextToCharNew(text, position, separator)
            AdhesionF = UnitConversions.GetTextToCharNew(text, position, separator)

            GeoFactor = UnitConversions.GetTextToCharNew(text, position, separator)
            HeadX = UnitConversions.GetTextToCharNew(text, position, separator)
            HeadZ = UnitConversions.GetTextToCharNew(text, position, separator)
            FirstPointX = UnitConversions.GetTextToCharNew(text, position, separator)
            FirstPointZ = UnitConversions.GetTextToCharNew(text, position, separator)
            EndPointX = UnitConversions.GetTextToCharNew(text, position, separator)
            EndPointZ = UnitConversions.GetTextToCharNew(text, position, separator)
            nDIV = UnitConversions.GetTextToCharNew(text, position, separator)
            DesignLoad = UnitConversions.GetTextToCharNew(text, position, ChrW(BinaryResources.GetInt(24)))


            ' nBOTTOM is an upper bound, not a count. With nBOTTOM = 2 the per-stage arrays are
            ' sized 0..2 and the loop reads three groups of five values, fifteen in all.
            ' RedimInputParameters keeps any existing entries, and the loop then overwrites them.
            Dim nBOTTOM As Integer = UnitConversions.GetTextToCharNew(text, position, ChrW(BinaryResources.GetInt(24)))
            RedimInputParameters(nBOTTOM)
            For i As Integer = 0 To nBOTTOM
                IsActive(i) = UnitConversions.GetTextToCharNew(text, position, separator)
                UseCapacityLoss(i) = UnitConversions.GetTextToCharNew(text, position, separator)
                CapLoss(i) = UnitConversions.GetTextToCharNew(text, position, separator)
                UseCustomCap(i) = UnitConversions.GetTextToCharNew(text, position, separator)
                CustomCap(i) = UnitConversions.GetTextToCharNew(text, position, ChrW(BinaryResources.GetInt(24)))
            Next


        End Sub

        ''' <summary>
        ''' Copies the stored inputs from S1 into S2 field by field, assigning into S2's existing
        ''' properties rather than replacing S2. Per-stage values are copied element by element.
        ''' </summary>
        Public Sub Copy(ByRef S1 As SoilReinforcement, ByRef S2 As SoilReinforcement)
            S2.Name = S1.Name
            S2.Type = S1.Type
            S2.Lfree = S1.Lfree
            S2.Lfix = S1.Lfix
            S2.Angle = S1.Angle
            S2.IsContinuous = S1.IsContinuous
            S2.IsPermanent = S1.IsPermanent

            S2.UsePercentageLoss = S1.UsePercentageLoss
            S2.IncludeCohesion = S1.IncludeCohesion
            S2.AdhesionF = S1.AdhesionF

            S2.Index = S1.Index
            S2.Area = S1.Area
            S2.Coefficient = S1.Coefficient
            S2.GeoFactor = S1.GeoFactor
            S2.HeadX = S1.HeadX
            S2.HeadZ = S1.HeadZ
            S2.FirstPointX = S1.FirstPointX
            S2.FirstPointZ = S1.FirstPointZ
            S2.EndPointX = S1.EndPointX
            S2.EndPointZ = S1.EndPointZ
            S2.nDIV = S1.nDIV
            S2.DesignLoad = S1.DesignLoad
            S2.Spacing = S1.Spacing
            S2.FacingStrength = S1.FacingStrength

            ' Per-stage arrays are copied only when S1 has them; otherwise S2's arrays are left as
            ' they were. n is taken from IsActive, so S1's other per-stage arrays and its force
            ' arrays must reach at least that upper bound, or the loop throws.
            If Not S1.IsActive Is Nothing Then
                Dim n As Integer = S1.IsActive.GetUpperBound(0)
                S2.RedimInputParameters(n)
                ' ResetResults resizes S2's result arrays to the same upper bound. Apart from the
                ' three reinforcement force arrays copied below, S2's results are not taken from
                ' S1.
                S2.ResetResults(n)
                For i As Integer = 0 To n
                    S2.IsActive(i) = S1.IsActive(i)
                    S2.ReinforcementForceI(i) = S1.ReinforcementForceI(i)
                    S2.ReinforcementForceC(i) = S1.ReinforcementForceC(i)
                    S2.ReinforcementForceD(i) = S1.ReinforcementForceD(i)
                    S2.UseCapacityLoss(i) = S1.UseCapacityLoss(i)
                    S2.CapLoss(i) = S1.CapLoss(i)
                    S2.UseCustomCap(i) = S1.UseCustomCap(i)
                    S2.CustomCap(i) = S1.CustomCap(i)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Copies an array of reinforcements. A Nothing source yields a Nothing target; otherwise
        ''' the caller's S2 variable is replaced by a new array with the same upper bound.
        ''' </summary>
        Public Sub Copy(ByRef S1() As SoilReinforcement, ByRef S2() As SoilReinforcement)
            If S1 Is Nothing Then
                S2 = Nothing
                Exit Sub
            Else
                Dim n As Integer = S1.GetUpperBound(0)
                ReDim S2(n)
                For i As Integer = 0 To n
                    ' Each slot gets a fresh instance, so S2 never holds the same objects as S1.
                    ' The constructor arguments only seed values, and Copy then overwrites them.
                    S2(i) = New SoilReinforcement(0, 0, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), 0, 0, 1)
                    Copy(S1(i), S2(i))
                Next
            End If
        End Sub


        ''' <summary>
        ''' Writes one wrapper element that holds a child element for each reinforcement. A Nothing
        ''' list still produces the empty wrapper element.
        ''' </summary>
        Public Shared Sub WriteXMLLIST(ByRef w As System.Xml.XmlWriter, ByRef reinforcements As List(Of SoilReinforcement), ByRef ID As String, Optional ByVal GENNAME As String = "SOILREINFORCEMENTLIST")
            w.WriteStartElement(GENNAME)
            w.WriteStartAttribute("ID", ID)
            Dim Index As Integer
            If Not reinforcements Is Nothing Then
                ' Index starts at -1 and is incremented before each write, so the children get IDs
                ' 0, 1, 2 and so on, in list order.
                Index = -1
                For Each reinforcement As AnchorModule.SoilReinforcement In reinforcements
                    Index += 1
                    reinforcement.WriteToXML(w, Index, "SOILREINFORCEMENT")
                Next
            End If
            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Rebuilds the list from scratch and discards whatever the caller passed in. Child nodes
        ''' not named SOILREINFORCEMENT are skipped, and an empty node list yields an empty list
        ''' rather than Nothing.
        ''' </summary>
        Public Shared Sub ReadXMLLIST(ByRef NN As Xml.XmlNodeList, ByRef reinforcements As List(Of SoilReinforcement))
            reinforcements = New List(Of SoilReinforcement)
            For Each N As Xml.XmlNode In NN
                Select Case N.LocalName
                    Case "SOILREINFORCEMENT"
                        Dim B As New SoilReinforcement()
                        B.ReadXML(N.ChildNodes)
                        reinforcements.Add(B)
                End Select
            Next
        End Sub

        ''' <summary>
        ''' The element names written here, such as A, C, b_Geo, X1, DL and S, are the keys ReadXML
        ''' matches on. Renaming one here without changing it there stops that field from loading.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef ID As String, Optional ByVal GENNAME As String = "SOILREINFORCEMENT")
            ' General SoilReinforcement
            w.WriteStartElement(GENNAME)
            w.WriteStartAttribute("ID", ID)
            w.WriteElementString("Name", Name)
            w.WriteElementString("Type", Type)
            w.WriteElementString("Lfree", Lfree)
            w.WriteElementString("Lfix", Lfix)
            w.WriteElementString("Angle", Angle)
            w.WriteElementString("IsContinuous", IsContinuous)
            w.WriteElementString("IsPermanent", IsPermanent)

            w.WriteElementString("UsePercentageLoss", UsePercentageLoss)
            w.WriteElementString("IncludeCohesion", IncludeCohesion)
            w.WriteElementString("AdhesionF", AdhesionF)

            w.WriteElementString("Index", Index)
            w.WriteElementString("A", Area)
            w.WriteElementString("C", Coefficient)
            w.WriteElementString("b_Geo", GeoFactor)
            w.WriteElementString("X", HeadX)
            w.WriteElementString("Z", HeadZ)
            w.WriteElementString("X1", FirstPointX)
            w.WriteElementString("Z1", FirstPointZ)
            w.WriteElementString("X2", EndPointX)
            w.WriteElementString("Z2", EndPointZ)
            w.WriteElementString("nDIV", nDIV)
            w.WriteElementString("DL", DesignLoad)
            w.WriteElementString("S", Spacing)
            w.WriteElementString("FacingStrength", FacingStrength)
            ' The per-stage arrays are written only when IsActive exists. When it does, all eight
            ' are written, so the other seven must also be allocated, which RedimInputParameters
            ' does together.
            If Not IsActive Is Nothing Then
                XmlStore.WriteBooleanArrayToXM(w, "IsActive", IsActive, "IsActive")
                XmlStore.WriteDoubleArrayToXM(w, "RF_I", ReinforcementForceI, "RF_I")
                XmlStore.WriteDoubleArrayToXM(w, "RF_C", ReinforcementForceC, "RF_C")
                XmlStore.WriteDoubleArrayToXM(w, "RF_D", ReinforcementForceD, "RF_D")
                XmlStore.WriteBooleanArrayToXM(w, "UseCapacityLoss", UseCapacityLoss, "UseCapacityLoss")
                XmlStore.WriteDoubleArrayToXM(w, "CapLoss", CapLoss, "CapLoss")
                XmlStore.WriteBooleanArrayToXM(w, "UseCustomCap", UseCustomCap, "UseCustomCap")
                XmlStore.WriteDoubleArrayToXM(w, "CustomCap", CustomCap, "CustomCap")
            End If
            w.WriteEndElement()
        End Sub

    End Class
End Module
