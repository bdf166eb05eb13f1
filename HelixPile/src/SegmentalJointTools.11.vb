Imports System.Xml

Partial Module SegmentalJointTools


    Partial Public Class JointStress
        ''' <summary>
        ''' Each child element is dispatched on its LocalName. Scalar names are assigned straight
        ''' from InnerText through VB's implicit conversion, so non-numeric text in a numeric
        ''' element throws and leaves the earlier fields already set. Elements that match no named
        ''' case are not skipped; they fall through to Case Else.
        ''' </summary>
        Public Sub ReadXML(ByRef nodes As XmlNodeList)
            For Each n As XmlNode In nodes
                Select Case n.LocalName
                    Case "THETA"
                        THETA = n.InnerText

                    Case "SegmentStartIndex"
                        SegmentStartIndex = n.InnerText
                    Case "SegmentEndIndex"
                        SegmentEndIndex = n.InnerText
                    Case "zFactor"
                        zFactor = n.InnerText


                    Case "iNODE"
                        iNODE = n.InnerText
                    Case "tEffective"
                        tEffective = n.InnerText
                    Case "P"
                        ' The element names "P" and "M" differ from the fields they fill,
                        ' AxialForces and MomentList, so renaming either field does not change
                        ' which element is read into it.
                        XmlStore.ReadDoubleListFromXML(n, AxialForces)

                    Case "M"
                        XmlStore.ReadDoubleListFromXML(n, MomentList)
                    Case "THETArot"
                        XmlStore.ReadDoubleListFromXML(n, THETArot)
                    Case "StressBlockDC"
                        XmlStore.ReadDoubleListFromXML(n, StressBlockDC)
                    Case "edgeShearStress"
                        XmlStore.ReadDoubleListFromXML(n, edgeShearStress)
                    Case "edgeShearStrength"
                        XmlStore.ReadDoubleListFromXML(n, edgeShearStrength)

                    Case "fv.d"
                        ' Instead of being read as a list of doubles, the children of this element
                        ' are parsed into RingTransfer by
                        ' WallStressCalculator.WallData.ReadXMLrtLine.
                        WallStressCalculator.WallData.ReadXMLrtLine(n.ChildNodes, RingTransfer)

                    Case Else
                        ' Each unrecognized element replaces MyXML with a new FractionBuilder
                        ' before reading its strings into Formulas. When several unknown elements
                        ' are present, only the strings of the last one remain.
                        MyXML = New FormulaFormatting.FractionBuilder
                        XmlStore.ReadStringListFromXML(n, MyXML.Formulas)
                End Select
            Next

        End Sub

    End Class

    Partial Public Class TbmProfile
        Public Name As String
        Public TAG As String
        Public Manufacturer As String
        ''' <summary>
        ''' Every new profile starts with NumberOfPads at 27 and mFriction at 0.25. The presets
        ''' reassign NumberOfPads, but nothing in these methods reassigns or converts mFriction.
        ''' </summary>
        Public NumberOfPads As Integer = 27
        Public ForcePerPadShoe As Double
        Public MaxPadThrust As Double
        Public EffectiveRamShoeWidth As Double
        Public EffectiveRamShoeHeight As Double

        Public RamShoeOutsideWidth As Double
        Public RamShoeInnerWidth As Double
        Public RamShoeThickness As Double

        Public PadArea As Double
        Public AppliedPressureUnderPadArea As Double
        Public EccentricitySegmentToRamShoe As Double
        Public EccentricitySegmentToBearingArea As Double
        Public EccentricityMaxSegmentAndRamShoeContactArea As Double
        Public MyUnitSystem As Integer
        Public TBMdiameter As Double
        Public ExcavationDiameter As Double
        Public HasEPB As Boolean
        Public EPBpressure As Double
        Public NominalTorque As Double
        Public BreaktrhoughTorque As Double
        Public TotalLength As Double
        Public ShieldLength As Double
        Public mFriction As Double = 0.25
        ''' <summary>
        ''' Shared by all profiles and starting at -1, so the first GetNextTag call returns "TBM_0".
        ''' WriteXMLlist saves it and ReadXMLlist restores it, so tags keep counting from the saved
        ''' value.
        ''' </summary>
        Public Shared DataSetCount As Integer = -1
        ''' <summary>
        ''' Only when assignTag is True does construction consume a tag from the shared counter.
        ''' With False, TAG stays Nothing until it is set or read.
        ''' </summary>
        Public Sub New(Optional ByVal assignTag As Boolean = False)
            If assignTag Then
                TAG = GetNextTag()
            End If
        End Sub
        Public Shared Function GetNextTag() As String
            ' The counter is incremented before it is formatted. For example, with DataSetCount at
            ' 4 the call returns "TBM_5" and leaves the counter at 5.
            DataSetCount += 1
            Return "TBM_" & DataSetCount
        End Function
        ''' <summary>
        ''' Fills in a preset whose values are entered in unit system 3. If the project uses another
        ''' system, one ModifyUnits pass converts and rounds the scaled fields, so calling
        ''' ModifyUnits again afterwards would scale them a second time.
        ''' </summary>
        Public Sub SetTypicalEPB(ByRef projectInfo As ProjectInfoHelper.ProjectInfo2)
            MyUnitSystem = 3

            HasEPB = True
            Name = "EPB"
            NumberOfPads = 27
            ForcePerPadShoe = 100000
            MaxPadThrust = 3500
            EffectiveRamShoeWidth = 390
            EffectiveRamShoeHeight = 258
            PadArea = 100780
            ' Derived before any conversion: 100000 / 100780 ≈ 0.99226. ModifyUnits later scales
            ' this stored quotient by U.SectionModulus instead of recomputing it from the
            ' converted force and area.
            AppliedPressureUnderPadArea = ForcePerPadShoe / PadArea
            EccentricitySegmentToRamShoe = 3.5
            EccentricitySegmentToBearingArea = 211.5
            EccentricityMaxSegmentAndRamShoeContactArea = 50
            TBMdiameter = 3250
            ExcavationDiameter = 3330
            TotalLength = 10829
            NominalTorque = 26500
            BreaktrhoughTorque = 111675
            EPBpressure = 35
            RamShoeOutsideWidth = 2087
            RamShoeInnerWidth = 2005
            RamShoeThickness = 135
            ShieldLength = 6500
            If projectInfo.UnitSystem <> 3 Then
                Dim U As New UnitConversions.UnitConversion
                ' The freshly created instance is immediately replaced by the converter that
                ' DetermineUnitConvertor returns for going from system 3 to the project's system.
                U = UnitConversions.DetermineUnitConvertor(3, projectInfo.UnitSystem)
                ModifyUnits(U, True, projectInfo.UnitSystem)
            End If
        End Sub

        ''' <summary>
        ''' Each field is multiplied by the factor for its kind: U.Dx for ram-shoe sizes and
        ''' eccentricities, U.L for overall lengths and diameters, and U.L squared for PadArea. A
        ''' second call scales the values again. MyUnitSystem is set to MyUNEW whatever U contains.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, DoRound As Boolean, ByRef MyUNEW As Integer)
            MyUnitSystem = MyUNEW
            ForcePerPadShoe *= U.PoissonRatio
            MaxPadThrust *= U.PoissonRatio
            EffectiveRamShoeWidth *= U.Dx
            EffectiveRamShoeHeight *= U.Dx
            ' PadArea uses the square of the length factor. For example, a factor of 0.001 turns
            ' 100780 into 0.10078.
            PadArea *= U.L ^ 2
            AppliedPressureUnderPadArea *= U.SectionModulus
            EccentricityMaxSegmentAndRamShoeContactArea *= U.Dx
            EccentricitySegmentToBearingArea *= U.Dx
            EccentricitySegmentToRamShoe *= U.Dx
            TBMdiameter *= U.L
            ExcavationDiameter *= U.L
            TotalLength *= U.L
            ShieldLength *= U.L
            BreaktrhoughTorque *= U.Moment
            EPBpressure *= U.SectionModulus
            RamShoeOutsideWidth *= U.Dx
            RamShoeInnerWidth *= U.Dx
            RamShoeThickness *= U.Dx
            ' When DoRound is True, each field is rounded to the digit count that U gives for its
            ' kind: rF for forces, j for Dx-scaled sizes, h for lengths and area, o for pressures
            ' and q for torque. Otherwise no field is rounded.
            If DoRound Then
                ForcePerPadShoe = Math.Round(ForcePerPadShoe, U.rF)
                MaxPadThrust = Math.Round(MaxPadThrust, U.rF)
                EffectiveRamShoeWidth = Math.Round(EffectiveRamShoeWidth, U.j)
                EffectiveRamShoeHeight = Math.Round(EffectiveRamShoeHeight, U.j)
                PadArea = Math.Round(PadArea, U.h)
                AppliedPressureUnderPadArea = Math.Round(AppliedPressureUnderPadArea, U.o)
                EccentricityMaxSegmentAndRamShoeContactArea = Math.Round(EccentricityMaxSegmentAndRamShoeContactArea, U.j)
                EccentricitySegmentToBearingArea = Math.Round(EccentricitySegmentToBearingArea, U.j)
                EccentricitySegmentToRamShoe = Math.Round(EccentricitySegmentToRamShoe, U.j)
                TBMdiameter = Math.Round(TBMdiameter, U.h)
                TotalLength = Math.Round(TotalLength, U.h)
                ShieldLength = Math.Round(ShieldLength, U.h)
                ExcavationDiameter = Math.Round(ExcavationDiameter, U.h)
                BreaktrhoughTorque = Math.Round(BreaktrhoughTorque, U.q)
                EPBpressure = Math.Round(EPBpressure, U.o)

                RamShoeInnerWidth = Math.Round(RamShoeInnerWidth, U.j)
                RamShoeOutsideWidth = Math.Round(RamShoeOutsideWidth, U.j)
                RamShoeThickness = Math.Round(RamShoeThickness, U.j)
            End If
        End Sub
        ''' <summary>
        ''' Uses the same preset geometry as SetTypicalEPB, but with HasEPB False, lower torques and
        ''' EPBpressure left unset. It ends with the same conditional conversion to the project's
        ''' unit system.
        ''' </summary>
        Public Sub SetTypicalHardRock(ByRef projectInfo As ProjectInfoHelper.ProjectInfo2)
            MyUnitSystem = 3

            HasEPB = False
            Name = "HardRock"
            NumberOfPads = 27
            ForcePerPadShoe = 100000
            MaxPadThrust = 3500
            EffectiveRamShoeWidth = 390
            EffectiveRamShoeHeight = 258
            PadArea = 100780
            AppliedPressureUnderPadArea = ForcePerPadShoe / PadArea
            EccentricitySegmentToRamShoe = 3.5
            EccentricitySegmentToBearingArea = 211.5
            EccentricityMaxSegmentAndRamShoeContactArea = 50
            TBMdiameter = 3250
            ExcavationDiameter = 3330
            TotalLength = 10829
            ShieldLength = 6500
            NominalTorque = 16000
            BreaktrhoughTorque = 65000
            RamShoeOutsideWidth = 2087
            RamShoeInnerWidth = 2005
            RamShoeThickness = 135

            If projectInfo.UnitSystem <> 3 Then
                Dim U As New UnitConversions.UnitConversion
                U = UnitConversions.DetermineUnitConvertor(3, projectInfo.UnitSystem)
                ModifyUnits(U, True, projectInfo.UnitSystem)
            End If
        End Sub

        Public Function Clone(Optional keepTag As Boolean = True) As TbmProfile
            ' Constructing with True calls GetNextTag, so every Clone advances DataSetCount. That
            ' object is then replaced by MemberwiseClone, a shallow copy that keeps this profile's
            ' TAG. With keepTag False, the clone's TAG is then set to an empty string.
            Dim AClone As New TbmProfile(True)
            AClone = MemberwiseClone()
            If Not keepTag Then

                AClone.TAG = ""
            End If

            Return AClone
        End Function


        Public Shared Sub WriteXMLlist(ByRef writer As Xml.XmlWriter, ByRef profiles As List(Of TbmProfile), ByRef listId As String, Optional ByRef elementName As String = "TBMprofileList")

            ' The shared counter is written as PID ahead of the profiles. Each profile's ID
            ' attribute is numbered from 0 in list order.
            writer.WriteStartElement(elementName)
            writer.WriteAttributeString("ID", listId)

            writer.WriteElementString("PID", TbmProfile.DataSetCount)

            Dim i As Integer = -1
            For Each t As TbmProfile In profiles
                i += 1
                t.WriteToXML(writer, i)
            Next

            writer.WriteEndElement()
        End Sub

        Public Shared Sub ReadXMLlist(ByRef nodes As XmlNodeList, ByRef profiles As List(Of TbmProfile))
            For Each n As XmlNode In nodes
                Select Case n.LocalName
                    Case "PID"
                        ' Restoring the counter from PID lets later GetNextTag calls continue
                        ' after the saved tags. The text is converted implicitly, so a non-integer
                        ' PID throws.
                        TbmProfile.DataSetCount = n.InnerText
                    Case "TBMprofile"
                        ' Each TBMprofile element becomes a fresh untagged profile, filled from
                        ' its child nodes and appended in document order. Elements with any other
                        ' name are skipped.
                        Dim nm = New TbmProfile(False)
                        nm.ReadXML(n.ChildNodes)

                        profiles.Add(nm)
                End Select
            Next

        End Sub

        Public Sub WriteToXML(ByRef w As XmlWriter, ByRef ID As String, Optional GENNAME As String = "TBMprofile")

            ' Each field is written as a child element named after it, with numbers and the
            ' Boolean turned into text implicitly. ReadXMLlist hands these children back to
            ' ReadXML.
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", ID)

            w.WriteElementString("Name", Name)
            w.WriteElementString("TAG", TAG)
            w.WriteElementString("Manufacturer", Manufacturer)
            w.WriteElementString("NumberOfPads", NumberOfPads)
            w.WriteElementString("ForcePerPadShoe", ForcePerPadShoe)
            w.WriteElementString("MaxPadThrust", MaxPadThrust)
            w.WriteElementString("EffectiveRamShoeWidth", EffectiveRamShoeWidth)
            w.WriteElementString("EffectiveRamShoeHeight", EffectiveRamShoeHeight)
            w.WriteElementString("PadArea", PadArea)
            w.WriteElementString("AppliedPressureUnderPadArea", AppliedPressureUnderPadArea)
            w.WriteElementString("EccentricitySegmentToRamShoe", EccentricitySegmentToRamShoe)
            w.WriteElementString("EccentricitySegmentToBearingArea", EccentricitySegmentToBearingArea)
            w.WriteElementString("EccentricityMaxSegmentAndRamShoeContactArea", EccentricityMaxSegmentAndRamShoeContactArea)
            w.WriteElementString("MyUnitSystem", MyUnitSystem)
            w.WriteElementString("TBMdiameter", TBMdiameter)
            w.WriteElementString("ExcavationDiameter", ExcavationDiameter)
            w.WriteElementString("HasEPB", HasEPB)
            w.WriteElementString("EPBpressure", EPBpressure)
            w.WriteElementString("NominalTorque", NominalTorque)
            w.WriteElementString("BreaktrhoughTorque", BreaktrhoughTorque)
            w.WriteElementString("TotalLength", TotalLength)
            w.WriteElementString("ShieldLength", ShieldLength)
            w.WriteElementString("RamShoeOutsideWidth", RamShoeOutsideWidth)
            w.WriteElementString("RamShoeInnerWidth", RamShoeInnerWidth)
            w.WriteElementString("RamShoeThickness", RamShoeThickness)
            w.WriteElementString("mFriction", mFriction)
            w.WriteEndElement()
        End Sub
    End Class

End Module
