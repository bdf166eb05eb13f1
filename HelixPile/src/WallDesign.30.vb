Partial Module WallDesign
    Partial Public Class Wall

        Public Shared Sub ReadArrayFromXML(ByRef Node As Xml.XmlNode, ByRef Walls() As Wall)
            ' Walls starts as Nothing and is only allocated by a "Count" child, so "Item" children
            ' must come after "Count" or the assignment below has no array to write into.
            Walls = Nothing
            Dim WallsCount As Integer = -1
            For Each ChildNode As System.Xml.XmlNode In Node.ChildNodes
                Select Case ChildNode.LocalName
                    Case "Count"
                        Dim WallCount As Integer = CInt(ChildNode.InnerText)
                        If WallCount >= 0 Then
                            ' ReDim gives upper bound WallCount, so a count of 3 yields four slots
                            ' (0 to 3); a negative count leaves Walls as Nothing.
                            ReDim Walls(WallCount)
                        End If
                    Case "Item"
                        ' WallsCount starts at -1, so the first "Item" lands in slot 0 and each
                        ' later one in the next slot, in document order.
                        WallsCount += 1
                        Walls(WallsCount) = New Wall
                        Walls(WallsCount).ReadFromXML(ChildNode)
                End Select

            Next
        End Sub
        Public Sub WriteToFile(ByRef FileName As String, ByRef UnitSystem As Integer)
            Try
                ' Any existing file is removed first; errors here, such as the file not existing,
                ' are ignored so writing still goes ahead.
                My.Computer.FileSystem.DeleteFile(FileName)
            Catch ex As Exception

            End Try

            Dim xmlr As New Xml.XmlTextWriter(FileName, System.Text.Encoding.UTF8)
            xmlr.WriteStartDocument(True)
            xmlr.WriteStartElement("Wall")
            xmlr.WriteAttributeString("Version", "13.1.8.11")
            ' The unit system is written before the wall data so that ReadXmlFile can compare it
            ' with the project's unit system and convert if needed.
            xmlr.WriteElementString("Unit", CStr(UnitSystem))
            WriteToXML(xmlr, "Wall", "14.7.5.2")
            xmlr.WriteEndElement()
            xmlr.WriteEndDocument()
            xmlr.Close()
        End Sub
        Public Shared Function ReadXmlFile(ByRef FileName As String, ByVal ProjUnit As Integer) As Wall
            Try
                ' Reading scans the "Wall" nodes for a "Data" node and returns the first "Item"
                ' found in it; any exception, including a bad Unit value, ends in Nothing.
                Dim NodeList As Xml.XmlNodeList = XmlStore.ReturnXmlNodeList(FileName, "Wall")
                Dim UnitSystem As Integer = -1
                For Each DataNode As Xml.XmlNode In NodeList
                    Select Case DataNode.LocalName
                        Case "Data"
                            For Each ItemNode As System.Xml.XmlNode In DataNode.ChildNodes
                                Select Case ItemNode.LocalName
                                    Case "Unit"
                                        ' The Unit value must come before the Item in the file;
                                        ' otherwise UnitSystem is still -1 when the Item is
                                        ' checked against ProjUnit.
                                        UnitSystem = CInt(ItemNode.InnerText)
                                    Case "Item"
                                        Dim NewWall As New Wall
                                        NewWall.ReadFromXML(ItemNode)
                                        Dim Convertor As UnitConversions.UnitConversion
                                        ' Conversion runs only when the file's units differ from
                                        ' the project's, and it changes NewWall in place.
                                        If ProjUnit <> UnitSystem Then
                                            Convertor = UnitConversions.DetermineUnitConvertor(UnitSystem, ProjUnit)
                                            ModifyUnits_OneWall(NewWall, Convertor, True)
                                        End If
                                        ' Material indices are capped at the last entry of the
                                        ' current project's material tables, so a wall saved with
                                        ' steel index 7 loaded into a project with 5 steels (upper
                                        ' bound 4) gets index 4.
                                        NewWall.SteelMatIndex = Math.Min(NewWall.SteelMatIndex, CountryLookup.Project3D.Steel.GetUpperBound(0))
                                        NewWall.ConcMatIndex = Math.Min(NewWall.ConcMatIndex, CountryLookup.Project3D.Concrete.GetUpperBound(0))
                                        NewWall.UnreinforcedConcMatIndex = Math.Min(NewWall.UnreinforcedConcMatIndex, CountryLookup.Project3D.Concrete.GetUpperBound(0))
                                        NewWall.GFRPmatIndex = 0
                                        ' Each diaphragm takes the wall's concrete index, and its
                                        ' rebar index is capped the same way as the wall's.
                                        For Each Dia As SectionModule.ConcreteSection In NewWall.Diaphragm
                                            Dia.ConcMatIndex = NewWall.ConcMatIndex
                                            Dia.RebarMatIndex = Math.Min(Dia.RebarMatIndex, CountryLookup.Project3D.RebarSteel.GetUpperBound(0))
                                        Next

                                        ' Only the first Item is returned; any further items in
                                        ' the same Data node are not read.
                                        Return NewWall
                                End Select

                            Next
                    End Select

                Next
            Catch ex As Exception

            End Try
            Return Nothing
        End Function
        Public Shared Function ReturnMatchingIndexList(ByRef Walls() As Wall, ByRef WallClassIndex As Integer, ByRef WWall As Double) As List(Of Integer)
            Dim MathcingIndex As New List(Of Integer)
            Dim tmpInt As Integer = -1
            For Each ThisWall In Walls
                tmpInt += 1
                ' Widths are compared after rounding to two decimals, so 0.304 and 0.3049 both
                ' round to 0.3 and match.
                If ThisWall.WallTypeClassIndex = WallClassIndex AndAlso Math.Round(ThisWall.Width, 2) = Math.Round(WWall, 2) Then
                    ' The stored value is the wall's position in Walls, counted by tmpInt, not a
                    ' property of the wall.
                    MathcingIndex.Add(tmpInt)
                End If
            Next
            Return MathcingIndex
        End Function
        Public Sub ResetConcreteAreaFromExternalPipe()
            ' Only walls whose Beam.Type is 1 are changed; for any other type the diaphragms keep
            ' their current section properties.
            If Me.Beam.Type = 1 Then
                Dim E As Double = CountryLookup.Project3D.Concrete(ConcMatIndex).E
                Dim tmpI As Double = ConcreteEffectI / 88
                For Each Dia In Me.Diaphragm
                    Dia.Type = 15
                    ' The diaphragm height is the pipe's inner diameter, e.g. D = 0.6 with tP =
                    ' 0.0125 gives 0.575.
                    Dia.Height = Me.Beam.D - 2 * Me.Beam.tP
                    Dia.Area = Math.PI * Dia.Height ^ 2
                    ' The pipe inertia is scaled by tmpI, which is ConcreteEffectI divided by 88.
                    Dia.MomentOfInertiaX = StrutFunctions.PipeI(Dia.Height, 0.5 * Dia.Height, 1) * tmpI
                    If IncludeReinforcementEI Then
                        Dia.ConcreteDesignStrength = CountryLookup.Project3D.Concrete(Dia.ConcMatIndex).Fc
                        Dia.DesignSteelYield = CountryLookup.Project3D.RebarSteel(Dia.RebarMatIndex).Fb
                        Dim SectOps As New SectionAnalysis.SectionState
                        SectOps.SetFromConcreteSection(Dia, 2, True, True, False, 0, False, 3, CountryLookup.Project3D.Concrete, CountryLookup.Project3D.RebarSteel, CountryLookup.Project3D.GeneralInfo)
                        ' With reinforcement included, the section's EI from SectionState is
                        ' divided by the concrete modulus E, so the stiffness is stored as an
                        ' equivalent concrete inertia that replaces the value set above.
                        Dim EI_Concrete As Double = SectOps.getEI(CountryLookup.Project3D, 0, tmpI, True) / E
                        Dia.MomentOfInertiaX = EI_Concrete
                    End If
                    ' Both axes get the same inertia.
                    Dia.InertiaY = Dia.MomentOfInertiaX
                Next
            End If
        End Sub
        Public Shared Function ReturnFromTag(ByRef WallCollec As List(Of Wall), ByRef Tag As String) As Wall
            ' A null collection gives Nothing; otherwise the first wall whose Tag matches is
            ' returned, and later duplicates are never reached.
            If WallCollec Is Nothing Then Return Nothing
            For Each Wall In WallCollec
                If Wall.Tag = Tag Then
                    Return Wall
                End If
            Next
            Return Nothing
        End Function
        Public Shared Function ReturnFromTag(ByRef WallCollec() As Wall, ByRef Tag As String) As Wall
            If WallCollec Is Nothing Then Return Nothing
            For Each Wall In WallCollec
                If Wall.Tag = Tag Then
                    Return Wall
                End If
            Next
            Return Nothing
        End Function
        Public Shared Function ReturnIndexFromTag(ByRef WallCollec() As Wall, ByRef Tag As String) As Integer
            ' A null array or a tag that matches no wall gives -1; with duplicate tags the lowest
            ' index wins.
            If WallCollec Is Nothing Then Return -1
            For t = 0 To WallCollec.GetUpperBound(0)
                If WallCollec(t).Tag = Tag Then
                    Return t
                End If
            Next
            Return -1
        End Function
        Public Function ReturnKrWallConnections(ByRef ProjInfo As ProjectInfoHelper.ProjectInfo2) As Double
            ' The base drift is 0.02, or 2 when UnitSystem is 1. Wall types 0, 1 and any unlisted
            ' type divide it by 5 (0.004 or 0.4). Type 2 divides it by 20 (0.001 or 0.1). Types 4
            ' and 5 return it unchanged.
            Dim XYDrift As Double = 0.02
            If ProjInfo.UnitSystem = 1 Then XYDrift *= 100
            Select Case WallType
                Case 0
                    XYDrift /= 5
                Case 1
                    XYDrift /= 5
                Case 2
                    XYDrift /= 20 'for panels
                Case 4, 5 'RigidWall
                    Return XYDrift
                Case Else
                    XYDrift /= 5
            End Select
            Return XYDrift
        End Function
        Public Shared Function ReturnPreferredDrillDiameter(ByRef PipeOD As Double, ByRef unitsystem As Integer) As Double
            Dim DrillDiameters As List(Of Double) = ReturnPreferredDrillDiameters(unitsystem)
            Dim DrillDiameter As Double
            ' The list is searched in stored order, not sorted order, so the first entry at least
            ' as large as PipeOD wins. For example, with unitsystem 1 and PipeOD 0.3 the result is
            ' 0.5, the first entry.
            For i = 0 To DrillDiameters.Count - 1
                If DrillDiameters.Item(i) >= PipeOD Then
                    DrillDiameter = DrillDiameters.Item(i)
                    Return DrillDiameter
                End If
            Next
            ' When no listed diameter is large enough, a fixed margin is added: 0.01 for
            ' unitsystem 1 or lower, 0.4 above that. So PipeOD 2.5 with unitsystem 1 gives 2.51.
            Dim Delta As Double = 0.01
            If unitsystem > 1 Then Delta = 0.4
            DrillDiameter = PipeOD + Delta
            Return DrillDiameter
        End Function
        Public Shared Function ReturnPreferredDrillDiameters(ByVal unitsystem As Integer) As List(Of Double)  'SI-->m         English --> inch
            Dim PreferredDrillDiameters As New List(Of Double)
            ' Unitsystem 1 gets its own list; every other value, including 0 or negative ones,
            ' gets the second list.
            If unitsystem = 1 Then
                PreferredDrillDiameters.Add(0.5)
                PreferredDrillDiameters.Add(0.7112)
                PreferredDrillDiameters.Add(0.241)
                PreferredDrillDiameters.Add(0.305)
                PreferredDrillDiameters.Add(2)
                PreferredDrillDiameters.Add(0.4)
                PreferredDrillDiameters.Add(0.457)
                PreferredDrillDiameters.Add(0.7)
                PreferredDrillDiameters.Add(0.6)
                PreferredDrillDiameters.Add(0.65)
                PreferredDrillDiameters.Add(0.75)
                PreferredDrillDiameters.Add(0.9)
                PreferredDrillDiameters.Add(1.25)
            Else
                ' The order of entries matters to ReturnPreferredDrillDiameter, because it takes
                ' the first one large enough, so reordering or inserting entries changes which
                ' diameter is chosen.
                PreferredDrillDiameters.Add(11)
                PreferredDrillDiameters.Add(0.2)
                PreferredDrillDiameters.Add(0.9)
                PreferredDrillDiameters.Add(4.375)
                PreferredDrillDiameters.Add(6.125)
                PreferredDrillDiameters.Add(9.75)
                PreferredDrillDiameters.Add(0.241)
                PreferredDrillDiameters.Add(2)
                PreferredDrillDiameters.Add(0.305)
                PreferredDrillDiameters.Add(2)
                PreferredDrillDiameters.Add(5.5)
                PreferredDrillDiameters.Add(0.4)
                PreferredDrillDiameters.Add(0.457)
            End If
            Return PreferredDrillDiameters
        End Function
    End Class

End Module
