Imports DeepEx2.Fem_Beams.BeamSection
Imports Newtonsoft.Json

Partial Module CodeTables
    Partial Public Class HelicalAnchor


        ''' <summary>
        ''' Fills this section from the children of xL, matching each child by its local name.
        ''' Unknown names are ignored, and document order decides which of two related elements
        ''' wins. UnitSystem is ByRef so the caller learns the unit system found in the data. Text
        ''' goes through implicit Visual Basic conversion, so a non-numeric value for a numeric
        ''' field throws.
        ''' </summary>
        Public Sub ReadFromXML(ByRef xL As System.Xml.XmlNode, ByRef UnitSystem As Integer)
            Dim HasUserPerimeter As Boolean

            ' Only these fields are reset before reading; every other field keeps its previous
            ' value when its element is absent.
            SectionType = 0
            HasMechanicalConnection = False
            HasExternalPipe = False


            Attachments.Clear()

            PlateShape = 0
            ' ConcreteSection must already exist, since its type is reset here and an RC element
            ' is read into it.
            ConcreteSection.Type = 0
            For Each ai As System.Xml.XmlNode In xL.ChildNodes
                Select Case ai.LocalName
                    Case "Name"
                        Name = ai.InnerText
                    Case "MAN"
                        Manufacturer = ai.InnerText
                    Case "TEL"
                        Telephone = ai.InnerText
                    Case "WEB"
                        WEB = ai.InnerText
                    Case "UnitSystem"
                        UnitSystem = ai.InnerText
                    Case "Dp"
                        PipeDiameter = ai.InnerText
                    Case "Tp"
                        PipeThickness = ai.InnerText
                    Case "A"
                        CrossSectionArea = ai.InnerText
                    Case "I"
                        MomentOfInertia = ai.InnerText
                    Case "Sxx"
                        SectionModulusX = ai.InnerText
                    Case "Sxy"
                        ElasticModulusXY = ai.InnerText
                    Case "Zxx"
                        PlasticModulusX = ai.InnerText
                    Case "r"
                        RadiusOfGyration = ai.InnerText
                    Case "J"
                        TorsionalConstant = ai.InnerText
                    Case "Ty"
                        YieldTorque = ai.InnerText
                    Case "Tplastic"
                        Tplastic = ai.InnerText
                    Case "UseDifferentPlates"
                        UseDifferentPlates = ai.InnerText
                    Case "Nhelix"
                        ' The value is used as an upper bound: 2 gives Helices(0 to 2), three
                        ' slots. ReDim without Preserve discards existing plates, so this element
                        ' must come before the plate list, or plates already read are lost.
                        Dim NewNhelix As Integer = ai.InnerText
                        ReDim Helices(NewNhelix)
                    Case "HelixSpacings"
                        For Each aij As System.Xml.XmlNode In ai.ChildNodes
                            Dim NameStr As String = aij.LocalName
                            Select Case NameStr
                                Case "HelixSpacingSingle"
                                    ' The Index attribute picks the slot; an index outside the
                                    ' bounds set by the earlier element throws. Each slot gets a
                                    ' fresh plate that reads its own node.
                                    Dim index As Integer = aij.Attributes("Index").InnerText
                                    Helices(index) = New CodeTables.HelixPlate
                                    Helices(index).ReadFromXML(aij)
                            End Select
                        Next
                    Case "NhelixCount"
                        ' The count is stored apart from the array size, and nothing here checks
                        ' that the two agree.
                        Nhelix = ai.InnerText
                    Case "InitialOffset"
                        InitialOffset = ai.InnerText
                    Case "Fy"
                        YieldStrength = ai.InnerText
                    Case "Fu"
                        UltimateStrength = ai.InnerText
                    Case "E"
                        ElasticModulus = ai.InnerText
                    Case "QuT"
                        TipCapacity = ai.InnerText
                    Case "Qshaft"
                        ShaftCapacity = ai.InnerText
                    Case "kT"
                        TipStiffness = ai.InnerText
                    Case "TorqueRating"
                        TorqueRating = ai.InnerText
                    Case "IsFullPlate"
                        ' A true value maps to SectionType 1, and false leaves it unchanged; a
                        ' SectionType element later in the document overrides it.
                        If CBool(ai.InnerText) Then
                            SectionType = 1
                        End If
                    Case "SectionType"
                        SectionType = ai.InnerText
                    Case "PlateShape"
                        PlateShape = ai.InnerText
                    Case "Fc"
                        ConcreteStrength = ai.InnerText
                    Case "Ec"
                        ConcreteModulus = ai.InnerText

                    Case "HasMechanicalConnection"
                        HasMechanicalConnection = ai.InnerText
                    Case "QyMechanical"
                        QyMechanical = ai.InnerText
                    Case "PerimeterUser"
                        ' Recorded so the default perimeter below is computed only when the data
                        ' gave none.
                        HasUserPerimeter = True
                        PerimeterUser = ai.InnerText
                    Case "HasExternalPipe"
                        HasExternalPipe = ai.InnerText

                    Case "Dp_ExtPipe"
                        ExternalPipe.OuterDiameter = ai.InnerText
                    Case "Tp_ExtPipe"
                        ExternalPipe.WallThickness = ai.InnerText
                    Case "A_ExtPipe"
                        ExternalPipe.Area = ai.InnerText
                    Case "I_ExtPipe"
                        ExternalPipe.MomentOfInertia = ai.InnerText
                    Case "Sxx_ExtPipe"
                        ExternalPipe.SectionModulusXX = ai.InnerText
                    Case "Zxx_ExtPipe"
                        ExternalPipe.PlasticModulusXX = ai.InnerText
                    Case "r_ExtPipe"
                        ExternalPipe.RadiusOfGyration = ai.InnerText
                    Case "J_ExtPipe"
                        ExternalPipe.TorsionalConstant = ai.InnerText

                    Case "HelicalPileConfigurations"
                        ' Receives the UnitSystem value read so far, which is the caller's value
                        ' unless a UnitSystem element came earlier.
                        Me.ReadHelicalPileConfigurationsXML(ai, UnitSystem)
                    Case "HasExternalRC"
                        HasExternalRC = ai.InnerText
                    Case "RC"
                        ' The RC element is always read as a round pile section.
                        ConcreteSection.ReadConcreteSectionXML(ai, ConcreteSectionType.Pile_Round_Section)
                    Case "HasFins"
                        HasFins = ai.InnerText
                    Case "Fin"
                        CoatingModel.ReadXML(ai.ChildNodes)

                End Select
            Next

            ' A missing or zero concrete strength is derived from YieldStrength: 340 / 170 = 2,
            ' rounded to the project's RoundingDigits.
            If ConcreteStrength = 0 Then
                ConcreteStrength = System.Math.Round(YieldStrength / 170, CountryLookup.Project3D.GeneralInfo.RoundingDigits)
            End If

            ' In the same way, a zero concrete modulus comes from ElasticModulus: 144000 / 72000 =
            ' 2.
            If ConcreteModulus = 0 Then
                ConcreteModulus = System.Math.Round(ElasticModulus / 72000, CountryLookup.Project3D.GeneralInfo.RoundingDigits)
            End If

            ' The integer SectionType is tested as a Boolean: any nonzero type gives π ×
            ' PipeDiameter and 0 gives 4 × PipeDiameter. With a diameter of 10 that is about 31.42
            ' or 40.
            If Not HasUserPerimeter Then
                If SectionType Then
                    PerimeterUser = Math.PI * PipeDiameter
                Else
                    PerimeterUser = 4 * PipeDiameter
                End If
            End If

        End Sub

        ''' <summary>
        ''' Reads a helical section from a file that SaveXMLFile wrote, and converts its values from
        ''' the file's unit system to the project's. False when the file cannot be read.
        ''' </summary>
        Public Function OpenFromXML(ByVal FileName As String) As Boolean
            ' Any failure in loading, reading or converting is caught and reported as False;
            ' fields assigned before the failure keep their new values.
            Try
                Dim doc As New System.Xml.XmlDocument
                doc.Load(FileName)
                Dim projectUnits As Integer = CountryLookup.Project3D.GeneralInfo.UnitSystem
                ' Seeded with the project's units, so a file without a UnitSystem element is taken
                ' as already in project units and is not converted.
                Dim fileUnits As Integer = projectUnits
                ReadFromXML(doc.DocumentElement, fileUnits)
                ' Conversion runs only when the file named a different unit system.
                If fileUnits <> projectUnits Then
                    ModifyUnits(UnitConversions.DetermineUnitConvertor(projectUnits, fileUnits), True)
                End If
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' The helix plate arrangement in short: "3x400mm" for equal plates, or each diameter
        ''' followed by "S" ("400S300S") for different plates; "N/A" when nothing can be built.
        ''' With OptFull the shaft goes first: "PP" D x t for a pipe, "SS" D for a solid square
        ''' bar, "HS" D x t for a hollow square section.
        ''' </summary>
        Public Function Return_HelixStringSummary(Optional ByVal OptFull As Boolean = False) As String
            ' RoundDX and UnitD from the project info control the rounding and the unit suffix.
            Dim info As ProjectInfoHelper.ProjectInfo2 = CountryLookup.GeneralInfo()
            Dim plates As String = ""
            Try
                ' The equal-plate form uses the Nhelix count and only the first plate's diameter:
                ' Nhelix 3 with a diameter of 400 and UnitD "mm" gives "3x400mm".
                If UseDifferentPlates = False Then
                    plates = Nhelix & "x" & Math.Round(Helices(0).HelixDiameter, info.RoundDX) & info.UnitD
                Else
                    ' Every plate is listed with a trailing "S", including the last one.
                    For i As Integer = 0 To Helices.GetUpperBound(0)
                        plates &= Math.Round(Helices(i).HelixDiameter, info.RoundDX) & "S"
                    Next
                End If
            Catch ex As Exception
            End Try
            ' An empty or missing Helices array throws inside the Try block, the error is
            ' swallowed and plates stays empty, which becomes "N/A".
            If plates = "" Then plates = "N/A"
            If Not OptFull Then Return plates

            Dim shaft As String = ""
            ' A SectionType outside 0 to 2 leaves shaft empty, so the result begins with a space.
            Select Case SectionType
                Case 0
                    ' A diameter of 219.1 and a thickness of 8 with plates "3x400mm" give
                    ' "PP219.1x8 3x400mm".
                    shaft = "PP" & Math.Round(PipeDiameter, info.RoundDX) & "x" & Math.Round(PipeThickness, info.RoundDX)
                Case 1
                    shaft = "SS" & Math.Round(PipeDiameter, info.RoundDX)
                Case 2
                    shaft = "HS" & Math.Round(PipeDiameter, info.RoundDX) & "x" & Math.Round(PipeThickness, info.RoundDX)
            End Select
            Return shaft & " " & plates
        End Function

    End Class

End Module
