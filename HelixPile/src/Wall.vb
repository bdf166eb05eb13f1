Partial Module WallDesign
    Partial Public Class Wall

#Region "Read/Write XML"
        ''' <summary>
        ''' Walks each direct child of the wall element and picks the target member by the child's
        ''' LocalName, so the order of the children mostly doesn't matter and unknown names are
        ''' skipped. A member with no matching child keeps whatever value it had before the call.
        ''' Text goes through CInt, CBool and CDbl, which follow the current culture; a child whose
        ''' text can't convert throws, and the read stops with the earlier members already changed.
        ''' </summary>
        Sub ReadFromXML(ByRef wn As Xml.XmlNode)
            Dim nodeName As String
            For Each v As Xml.XmlNode In wn.ChildNodes
                nodeName = v.LocalName
                Select Case nodeName
                    Case "ID" : ID = v.InnerText
                    Case "Tag" : Tag = v.InnerText
                    Case "Lag_Settings"
                        ' A fresh settings object is created on every read, so any lagging
                        ' settings held before are replaced rather than merged.
                        Lag_Settings = New LaggingDesign.LaggingSettings
                        Lag_Settings.ReadXML(v)
                    Case "Name" : Name = v.InnerText
                    Case "WallType" : WallType = CInt(v.InnerText)
                    Case "PileType" : PileType = CInt(v.InnerText)
                    Case "WallTypeClassIndex" : WallTypeClassIndex = CInt(v.InnerText)
                    Case "PipeIsCustom" : PipeIsCustom = CBool(v.InnerText)
                    Case "PipesIncludeConcreteCap" : PipesIncludeConcreteCap = CBool(v.InnerText)
                    Case "Lb" : Lb = CDbl(v.InnerText)
                    Case "CustomPipeOD"
                        ' Unlike Lag_Settings, an existing custom pipe section is reused and read
                        ' into, and it is created only when none is present yet.
                        If CustomPipeOD Is Nothing Then
                            CustomPipeOD = New clsCorrugatedSheetPileSection()
                        End If
                        CustomPipeOD.ReadXML(v)

                    ' The stored element name is "W", but it fills Width.
                    Case "W" : Width = CDbl(v.InnerText)
                    Case "S" : S = CDbl(v.InnerText)
                    Case "Swater" : Swater = CDbl(v.InnerText)
                    Case "Fc" : Fc = CDbl(v.InnerText)
                    Case "Econc" : Econc = CDbl(v.InnerText)
                    Case "FyRebar" : FyRebar = CDbl(v.InnerText)
                    Case "Esteel" : Esteel = CDbl(v.InnerText)
                    Case "FySteel" : FySteel = CDbl(v.InnerText)
                    Case "vP" : vP = CDbl(v.InnerText)
                    Case "Spass" : Spass = CDbl(v.InnerText)
                    Case "Sact" : Sact = CDbl(v.InnerText)
                    Case "PileOffset" : PileOffset = CDbl(v.InnerText)
                    Case "PileOffsetRigidBehavior" : PileOffsetRigidBehavior = CBool(v.InnerText)
                    Case "PileOffsetStiffnessFactor" : PileOffsetStiffnessFactor = CDbl(v.InnerText)
                    Case "UsePileOffset" : UsePileOffset = CBool(v.InnerText)
                    Case "gSteel" : gSteel = CDbl(v.InnerText)
                    Case "gConc" : gConc = CDbl(v.InnerText)
                    Case "UseReinforcement" : UseReinforcement = CBool(v.InnerText)
                    Case "UsePlainConcrete" : UsePlainConcrete = CBool(v.InnerText)
                    Case "FcTP" : FcTP = CDbl(v.InnerText)
                    Case "FillWConcrete" : FillWConcrete = CBool(v.InnerText)
                    Case "UseCover" : UseCover = CBool(v.InnerText)
                    Case "UsePipeThread" : UsePipeThread = CBool(v.InnerText)
                    Case "ThreadReduce" : ThreadReduce = CDbl(v.InnerText)
                    Case "ConcreteEffectI" : ConcreteEffectI = CDbl(v.InnerText)
                    Case "LxUnbraced_Subgrade" : LxUnbraced_Subgrade = CDbl(v.InnerText)
                    Case "ConcMatIndex" : ConcMatIndex = CInt(v.InnerText)
                    Case "ConcSteelIndex" : ConcSteelIndex = CInt(v.InnerText)
                    Case "SteelMatIndex" : SteelMatIndex = CInt(v.InnerText)
                    Case "UnreinforcedConcMatIndex" : UnreinforcedConcMatIndex = CInt(v.InnerText)
                    Case "TimberMatIndex" : TimberMatIndex = CInt(v.InnerText)
                    Case "UseGFRP" : UseGFRP = CBool(v.InnerText)
                    Case "GFRPmatIndex" : GFRPmatIndex = CInt(v.InnerText)
                    ' Sheet and CombinedSheet share one reader, and CombinedSheetData goes through
                    ' a separate reader for the combined data.
                    Case "Sheet" : SheetPileTools.ReadSheetPileXML(v, Sheet)
                    Case "Beam" : SteelBeamXml.ReadSteelBeamFromXML(Beam, v)
                    Case "CombinedSheet" : SheetPileTools.ReadSheetPileXML(v, CombinedSheet)
                    Case "CombinedSheetData" : SheetPileTools.ReadCombinedSheetPileXML(v, CombinedSheetData)

                    ' The box sheet is rebuilt as a new SheetPile each time and then reads its own
                    ' element through the SheetPile's node-based ReadXML.
                    Case "MyBoxSheet"
                        MyBoxSheet = New SheetPileModule.SheetPile
                        MyBoxSheet.ReadXML(v)
                    Case "UseDoubleChannel" : UseDoubleChannel = CBool(v.InnerText)
                    Case "ChannelOffset" : ChannelOffset = CDbl(v.InnerText)
                    Case "SP_ClaysIgnore" : SP_ClaysIgnore = CBool(v.InnerText)
                    Case "SP_ClaysM" : SP_ClaysM = CDbl(v.InnerText)
                    Case "Secant_EmptyPile_Different" : Secant_EmptyPile_Different = CBool(v.InnerText)
                    Case "Secant_EmptyPile_Size" : Secant_EmptyPile_Size = CDbl(v.InnerText)
                    Case "Secant_MultipleEmptyPiles" : Secant_MultipleEmptyPiles = CBool(v.InnerText)
                    Case "Secant_NemptyPiles" : Secant_NemptyPiles = CInt(v.InnerText)
                    Case "UseMultipleSlabs" : UseMultipleSlabs = CBool(v.InnerText)
                    ' The element named "VibroPierStarts" fills the Offsets array.
                    Case "VibroPierStarts" : XmlStore.ReadDoubleArrayFromXML(v, Offsets)

                    Case "Diaphragm"
                        ' n starts at -1 and is raised before each use, so the first Element lands
                        ' at index 0. The Count child has to come before the Element children,
                        ' because the elements are written into the array Count allocated. For
                        ' example, Count 3 gives indexes 0 to 2, and three Elements then fill n =
                        ' 0, 1, 2.
                        Dim n As Integer = -1
                        For Each vl As Xml.XmlNode In v.ChildNodes
                            Select Case vl.LocalName
                                Case "Count"
                                    Dim c As Integer = CInt(vl.InnerText)
                                    If c >= 1 Then
                                        ' ReDim without Preserve drops any diaphragm sections held
                                        ' before, and a Count below 1 leaves the member as
                                        ' Nothing.
                                        ReDim Diaphragm(c - 1)
                                    Else
                                        Diaphragm = Nothing
                                    End If
                                Case "Element"
                                    n += 1
                                    ' Every diaphragm slot gets its own new ConcreteSection(1),
                                    ' which then reads itself from its Element node.
                                    Diaphragm(n) = New SectionModule.ConcreteSection(1)
                                    Diaphragm(n).ReadConcreteSectionXML(vl)
                            End Select
                        Next

                    Case "UserBeams"
                        ' This follows the same Count-then-Element pattern as Diaphragm, with n as
                        ' a zero-based slot index.
                        Dim n As Integer = -1
                        For Each vl As Xml.XmlNode In v.ChildNodes
                            Select Case vl.LocalName
                                Case "Count"
                                    Dim c As Integer = CInt(vl.InnerText)
                                    If c >= 1 Then
                                        ' As with Diaphragm, ReDim without Preserve drops any user
                                        ' beams held before, and a Count below 1 sets the member
                                        ' to Nothing.
                                        ReDim UserBeams(c - 1)
                                    Else
                                        UserBeams = Nothing
                                    End If
                                Case "Element"
                                    n += 1
                                    ' No beam object is created here: the slot UserBeams(n) is
                                    ' handed to ReadUserBeamXML together with the node, and that
                                    ' routine does the filling.
                                    UnitConversions.ReadUserBeamXML(vl, UserBeams(n))
                            End Select
                        Next

                    Case "LagIndex_Conc" : LagIndex_Conc = CInt(v.InnerText)
                    Case "LagIndex_Timber" : LagIndex_Timber = CInt(v.InnerText)
                    Case "LagPosition" : LagPosition = CInt(v.InnerText)
                    Case "LagType" : LagType = CInt(v.InnerText)
                    Case "Lag_SteelFy" : Lag_SteelFy = CDbl(v.InnerText)
                    Case "Lag_SteelT" : Lag_SteelT = CDbl(v.InnerText)
                    Case "HasReinforcedSecondaryPile" : HasReinforcedSecondaryPile = CBool(v.InnerText)
                    Case "PileSecondary"
                        ' The element is named "PileSecondary" and fills SecondaryPile. An
                        ' existing section is reused, and a new ConcreteSection(1) is made only
                        ' when the member is Nothing.
                        If SecondaryPile Is Nothing Then
                            SecondaryPile = New SectionModule.ConcreteSection(1)
                        End If
                        SecondaryPile.ReadConcreteSectionXML(v)

                    ' SheetPile, CorrugatedSheet and USERPLATE are not created here, so they must
                    ' already hold instances. Each is given the element's child list rather than
                    ' the element itself.
                    Case "VinylSheetPile" : SheetPile.ReadXML(v.ChildNodes)
                    Case "CorrugatedSheet" : CorrugatedSheet.ReadXML(v.ChildNodes)
                    Case "Permeability" : Permeability = CDbl(v.InnerText)
                    Case "FEM3DMODE" : FEM3DMODE = CInt(v.InnerText)
                    Case "FEM3D_RATIOI2" : FEM3D_RATIOI2 = CDbl(v.InnerText)
                    Case "FEM3D_RATIOI12" : FEM3D_RATIOI12 = CDbl(v.InnerText)
                    Case "FEM3D_RATIOA13" : FEM3D_RATIOA13 = CDbl(v.InnerText)
                    Case "FEM3D_RATIOA23" : FEM3D_RATIOA23 = CDbl(v.InnerText)
                    Case "USERPLATE" : USERPLATE.ReadXML(v.ChildNodes)
                    Case "IncludeReinforcementEI" : IncludeReinforcementEI = CBool(v.InnerText)
                    Case "SoldierPileIsDrilled" : SoldierPileIsDrilled = CBool(v.InnerText)
                    Case "PlainConcreteCodeMode" : PlainConcreteCodeMode = CInt(v.InnerText)
                    Case "HasFillerPile" : HasFillerPile = CBool(v.InnerText)
                End Select
            Next
        End Sub
#End Region

        ' The custom pipe's corrugated section, as its own element of the wall's XML.
        Public CustomPipeOD As clsCorrugatedSheetPileSection
    End Class

    ' A corrugated sheet section (SectionLibrary.SheetSection) read from its own XML element.
    Public Class clsCorrugatedSheetPileSection
        Inherits SectionLibrary.SheetSection
        ''' <summary>
        ''' This overload takes a single element and passes its child list to the inherited
        ''' list-based ReadXML, so the wall can hand over its CustomPipeOD node directly. Overloads
        ''' adds it next to the base class's ReadXML instead of hiding it.
        ''' </summary>
        Public Overloads Sub ReadXML(ByRef node As Xml.XmlNode)
            ReadXML(node.ChildNodes)
        End Sub
    End Class
End Module
