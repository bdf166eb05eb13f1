Partial Module WallDesign

#Region "Calculate Modules"

    '''<summary>Returns true if b is a different section from a</summary>
    Function WallSectionMatches(ByRef a As Wall, ByRef b As Wall) As Boolean
        ' Because b is passed ByRef, a missing b is replaced in the caller by a new default Wall.
        ' The result is then True whenever a differs from a fresh wall's defaults, and the caller
        ' keeps the new object afterwards.
        If b Is Nothing Then b = New Wall
        ' a's lagging settings are created if missing so the Lag_Settings.Equals call at the end
        ' gets an object as its argument. This assignment also changes the caller's wall.
        If a.Lag_Settings Is Nothing Then a.Lag_Settings = New LaggingDesign.LaggingSettings
        ' Each check returns True at the first differing field, so the order of the checks affects
        ' only how soon the answer comes, never the answer itself. A new Wall field that changes
        ' the section needs its own line here, or edits to it will read as "same section".
        If b.Name <> a.Name Then Return True
        If b.WallType <> a.WallType Then Return True
        If b.PileType <> a.PileType Then Return True
        If b.WallTypeClassIndex <> a.WallTypeClassIndex Then Return True
        If b.PipeIsCustom <> a.PipeIsCustom Then Return True
        If b.PipesIncludeConcreteCap <> a.PipesIncludeConcreteCap Then Return True
        ' Doubles are compared exactly with <>, so a value that changes by a tiny rounding amount,
        ' for example after a unit conversion round trip, counts as a different section.
        If b.Lb <> a.Lb Then Return True
        If b.Width <> a.Width Then Return True
        If b.S <> a.S Then Return True
        If b.Swater <> a.Swater Then Return True
        If b.Fc <> a.Fc Then Return True
        If b.Econc <> a.Econc Then Return True
        If b.FyRebar <> a.FyRebar Then Return True
        If b.Esteel <> a.Esteel Then Return True
        If b.FySteel <> a.FySteel Then Return True
        If b.vP <> a.vP Then Return True
        If b.Spass <> a.Spass Then Return True
        If b.Sact <> a.Sact Then Return True
        If b.PileOffset <> a.PileOffset Then Return True
        If b.PileOffsetRigidBehavior <> a.PileOffsetRigidBehavior Then Return True
        If b.PileOffsetStiffnessFactor <> a.PileOffsetStiffnessFactor Then Return True
        If b.UsePileOffset <> a.UsePileOffset Then Return True
        If b.gSteel <> a.gSteel Then Return True
        If b.gConc <> a.gConc Then Return True
        If b.UseReinforcement <> a.UseReinforcement Then Return True
        If b.UsePlainConcrete <> a.UsePlainConcrete Then Return True
        If b.FcTP <> a.FcTP Then Return True
        If b.FillWConcrete <> a.FillWConcrete Then Return True
        If b.UseCover <> a.UseCover Then Return True
        If b.UsePipeThread <> a.UsePipeThread Then Return True
        If b.ThreadReduce <> a.ThreadReduce Then Return True
        If b.ConcreteEffectI <> a.ConcreteEffectI Then Return True
        If b.LxUnbraced_Subgrade <> a.LxUnbraced_Subgrade Then Return True
        If b.ConcMatIndex <> a.ConcMatIndex Then Return True
        If b.ConcSteelIndex <> a.ConcSteelIndex Then Return True
        If b.SteelMatIndex <> a.SteelMatIndex Then Return True
        If b.UnreinforcedConcMatIndex <> a.UnreinforcedConcMatIndex Then Return True
        If b.TimberMatIndex <> a.TimberMatIndex Then Return True
        If b.UseGFRP <> a.UseGFRP Then Return True
        If b.GFRPmatIndex <> a.GFRPmatIndex Then Return True
        ' SheetPileTools.SheetPileMatches returns True for equal sections, hence the "= False"
        ' test to detect a difference.
        If SheetPileTools.SheetPileMatches(b.Sheet, a.Sheet) = False Then Return True
        If SheetPileTools.SheetPileMatches(b.CombinedSheet, a.CombinedSheet) = False Then Return True
        If a.Sheet.Equals(a.Sheet) = False Then Return True
        ' Both walls get a box sheet object if they lack one. The capacity code later reads
        ' MyBoxSheet.Primary for WallType 9, and these assignments also change the callers' walls.
        If a.MyBoxSheet Is Nothing Then a.MyBoxSheet = New SheetPileModule.SheetPile
        If b.MyBoxSheet Is Nothing Then b.MyBoxSheet = New SheetPileModule.SheetPile
        If b.UseDoubleChannel <> a.UseDoubleChannel Then Return True
        If b.ChannelOffset <> a.ChannelOffset Then Return True
        If b.SP_ClaysIgnore <> a.SP_ClaysIgnore Then Return True
        If b.SP_ClaysM <> a.SP_ClaysM Then Return True
        If b.Secant_EmptyPile_Different <> a.Secant_EmptyPile_Different Then Return True
        If b.Secant_EmptyPile_Size <> a.Secant_EmptyPile_Size Then Return True
        If b.Secant_MultipleEmptyPiles <> a.Secant_MultipleEmptyPiles Then Return True
        If b.Secant_NemptyPiles <> a.Secant_NemptyPiles Then Return True
        ' Steel beams are compared through SteelBeamXml.SteelBeamMatches, where True means equal.
        If SteelBeamXml.SteelBeamMatches(b.Beam, a.Beam) = False Then Return True
        If b.UseMultipleSlabs <> a.UseMultipleSlabs Then Return True
        ' Both Diaphragm arrays must be allocated, because GetUpperBound on Nothing throws. A
        ' different slab count is a different section: 3 slabs against 2 gives upper bounds 2 and
        ' 1 and returns True.
        Dim j As Integer, n As Integer = a.Diaphragm.GetUpperBound(0)
        If n <> b.Diaphragm.GetUpperBound(0) Then Return True
        If SteelBeamXml.SteelBeamMatches(b.Beam, a.Beam) = False Then Return True
        ' Offsets is indexed in step with Diaphragm, so both walls' Offsets arrays need at least n
        ' + 1 entries. Each diaphragm section decides its own equality through Matches.
        For j = 0 To n
            If b.Offsets(j) <> a.Offsets(j) Then Return True
            If b.Diaphragm(j).Matches(a.Diaphragm(j)) = False Then Return True
        Next
        ' User beams follow the same rule as the diaphragms: both arrays must exist and the upper
        ' bounds must agree before any element is read. Then six values per beam are compared.
        n = a.UserBeams.GetUpperBound(0)
        If b.UserBeams.GetUpperBound(0) <> n Then Return True
        For j = 0 To n
            If b.UserBeams(j).Thickness <> a.UserBeams(j).Thickness Then Return True
            If b.UserBeams(j).ElasticModulus <> a.UserBeams(j).ElasticModulus Then Return True
            If b.UserBeams(j).Ztop <> a.UserBeams(j).Ztop Then Return True
            If b.UserBeams(j).Zbot <> a.UserBeams(j).Zbot Then Return True
            If b.UserBeams(j).ERC1 <> a.UserBeams(j).ERC1 Then Return True
            If b.UserBeams(j).ERC2 <> a.UserBeams(j).ERC2 Then Return True
        Next
        ' Lagging indexes, position, type and steel lagging values are plain field comparisons.
        ' The fuller lagging settings object is compared separately at the end.
        If b.LagIndex_Conc <> a.LagIndex_Conc Then Return True
        If b.LagIndex_Timber <> a.LagIndex_Timber Then Return True

        If b.LagPosition <> a.LagPosition Then Return True
        If b.LagType <> a.LagType Then Return True
        If b.Lag_SteelFy <> a.Lag_SteelFy Then Return True
        If b.Lag_SteelT <> a.Lag_SteelT Then Return True

        If b.HasReinforcedSecondaryPile <> a.HasReinforcedSecondaryPile Then Return True
        ' Secondary piles are only created here, as ConcreteSection(0), so that both walls carry
        ' one after the call.
        If a.SecondaryPile Is Nothing Then a.SecondaryPile = New SectionModule.ConcreteSection(0)
        If b.SecondaryPile Is Nothing Then b.SecondaryPile = New SectionModule.ConcreteSection(0)

        ' The vinyl sheet pile is compared by these five values only. SheetPile is created with
        ' each Wall, so it is present unless it was set to Nothing afterwards.
        If b.SheetPile.ElasticModulus <> a.SheetPile.ElasticModulus Then Return True
        If b.SheetPile.YieldStress <> a.SheetPile.YieldStress Then Return True
        If b.SheetPile.Fcreep <> a.SheetPile.Fcreep Then Return True
        If b.SheetPile.Mallow <> a.SheetPile.Mallow Then Return True
        If b.SheetPile.Mult <> a.SheetPile.Mult Then Return True
        ' Equality of the lagging settings is decided by LaggingSettings.Equals. b.Lag_Settings is
        ' not filled in above, so b must already carry settings.
        If b.Lag_Settings.Equals(a.Lag_Settings) = False Then Return True
        ' Reaching this line means every checked value agrees, so the section is treated as
        ' unchanged.
        Return False
    End Function

#End Region

    Partial Public Class Wall '**************************************************************************************************************************
        ' WallType of a soldier pile (and lagging) wall and of a secant pile wall.
        Private Const Soldier_Pile_and_Lag_Wall As Integer = 0
        ''' <summary>
        ''' These two codes are the WallType values tested in GetPileOffsetBasedOnWallType. They
        ''' equal BoredWall (0) and ContiguosPile (2) in the ProjectInfo enum that drives the
        ''' capacity selection.
        ''' </summary>
        Private Const Secant_Pile_Wall As Integer = 2

        Public Name As String
        Public Tag As String
        Public ID As Integer
        Public PipeIsCustom As Boolean
        ''' <summary>
        ''' PlainConcreteCodeMode defaults to 1 and is written to XML. It is not part of
        ''' WallSectionMatches, so changing it alone does not mark the section as different.
        ''' </summary>
        Public PlainConcreteCodeMode As Integer = 1
        Public Lb As Double
        Public UseElPass As Boolean
        Public ELpass As Double
        Public UseReinforcement As Boolean
        Public UseDoubleChannel As Boolean
        Public UseMultipleSlabs As Boolean
        Public Fc As Double, Econc As Double, FyRebar As Double, Esteel As Double, FySteel As Double, FcTP As Double, UsePlainConcrete As Boolean
        Public gConc As Double, gSteel As Double
        Public ConcMatIndex As Integer, ConcSteelIndex As Integer, SteelMatIndex As Integer, UnreinforcedConcMatIndex As Integer, TimberMatIndex As Integer, GFRPmatIndex As Integer, UseGFRP As Boolean
        Public vP As Double
        ''' <summary>
        ''' Each user beam carries thickness, elastic modulus, Ztop, Zbot and two ERC values, all
        ''' compared in WallSectionMatches. The array must be allocated before that comparison or
        ''' the written upper bound is -1.
        ''' </summary>
        Public UserBeams() As UnitConversions.UserBeam
        Public SP_ClaysIgnore As Boolean, SP_ClaysM As Double, FillWConcrete As Boolean, ThreadReduce As Double, UsePipeThread As Boolean
        Public LagType As Integer
        Public LagPosition As Integer
        Public LagIndex_Conc As Integer
        Public LagIndex_Timber As Integer
        Public ConcreteEffectI As Double
        Public PipesIncludeConcreteCap As Boolean
        Public LxUnbraced_Subgrade As Double
        Public UsePileOffset As Boolean
        Public PileOffsetRigidBehavior As Boolean
        Public PileOffsetStiffnessFactor As Double
        Public UseCover As Boolean
        ''' <summary>
        ''' CombinedSheet is both compared and written as a sheet pile section. CombinedSheetData is
        ''' only written, through its own combined-data writer.
        ''' </summary>
        Public CombinedSheet As SheetPileTools.SheetPileSection, CombinedSheetData As SheetPileTools.CombinedSheetPileData
        Public Lag_Settings As LaggingDesign.LaggingSettings
        Public Secant_MultipleEmptyPiles As Boolean
        Public Secant_NemptyPiles As Integer
        Public Lag_SteelT As Double
        Public Lag_SteelFy As Double
        ''' <summary>
        ''' SheetPile is created with every wall, while SecondaryPile starts as Nothing and is
        ''' created as ConcreteSection(0) on demand by WallSectionMatches and WriteToXML.
        ''' </summary>
        Public HasReinforcedSecondaryPile As Boolean, SecondaryPile As SectionModule.ConcreteSection, SheetPile As New SheetPileDataReader.VinylSheetPile
        Public CorrugatedSheet As New SectionLibrary.SheetSection
        Public Permeability As Double = 1 'feet/hr.
        Public FEM3DMODE As Integer

        ''' <summary>
        ''' Shadows hides any member of the same name inherited from Wall's base type. Being
        ''' constants, both values are shared and can be read through the class name.
        ''' </summary>
        Public Shadows Const FemModeFixed As Integer = 1, ExtendedTypeCode As Integer = 2

        Public USERPLATE As New UserPlate
        ''' <summary>
        ''' Math.Round to one decimal leaves whole numbers unchanged, so these defaults are simply
        ''' 60, 85, 312 and 85. WriteToXML writes them with ToString.
        ''' </summary>
        Public FEM3D_RATIOI2 As Double = Math.Round(60, 1)
        Public FEM3D_RATIOI12 As Double = Math.Round(85, 1)
        Public FEM3D_RATIOA13 As Double = Math.Round(312, 1)
        Public FEM3D_RATIOA23 As Double = Math.Round(85, 1)

        Public IncludeReinforcementEI As Boolean = False
        Public SoldierPileIsDrilled As Boolean = False 'Determines wether the soldier pile is driven or drilled. If drilled, a "cap" can be considered on the bottom of the soldier pile.
        ''' <summary>
        ''' HasFillerPile affects only secant walls. Without it, a secant wall's offset stays 1
        ''' regardless of PileOffset.
        ''' </summary>
        Public HasFillerPile As Boolean = False

        ''' <summary>
        ''' Only Name is set here, so a new wall never has Name as Nothing. Every other field keeps
        ''' its declared default.
        ''' </summary>
        Sub New()
            Name = ""
        End Sub
        ''' <summary>
        ''' The result starts at 1 and stays 1 for every wall type other than the two constants, for
        ''' secant walls without a filler pile, and for soldier pile walls with UsePileOffset off.
        ''' </summary>
        Function GetPileOffsetBasedOnWallType() As Double
            GetPileOffsetBasedOnWallType = 1
            If WallType = Soldier_Pile_and_Lag_Wall Or WallType = Secant_Pile_Wall Then
                If WallType = Secant_Pile_Wall Then
                    If HasFillerPile Then
                        If Secant_EmptyPile_Different Then
                            ' The offset grows by half the difference between the empty pile size
                            ' and Width, and is floored at 1. With PileOffset 4, size 30 and Width
                            ' 24 it gives 4 + 15 - 12 = 7, while size 16 gives 0, which is raised
                            ' to 1.
                            GetPileOffsetBasedOnWallType = Math.Max(PileOffset + (Secant_EmptyPile_Size / 2) - (Width / 2), 1)
                        Else 'Empty Pile is the same size as the W Section (Soldier Pile)
                            ' When the empty pile matches the soldier section, PileOffset is used
                            ' as it stands, with no floor of 1, so an offset of 0 stays 0.
                            GetPileOffsetBasedOnWallType = PileOffset
                        End If
                    End If
                ElseIf UsePileOffset Then
                    ' A soldier pile wall with UsePileOffset on also takes PileOffset unfloored.
                    ' The other flags, HasFillerPile and the secant settings, are ignored for it.
                    GetPileOffsetBasedOnWallType = PileOffset
                End If
            End If
        End Function

        ''' <summary>
        ''' The design width is the pile width plus the type-dependent offset. With Width 24 and the
        ''' secant example offset of 7 this returns 31, and a soldier pile wall with UsePileOffset
        ''' off returns Width + 1.
        ''' </summary>
        Function GetSectionWidth() As Double
            Return Width + GetPileOffsetBasedOnWallType()
        End Function
    End Class

End Module
