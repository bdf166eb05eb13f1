Imports System.Math
Imports System.Xml
Partial Module WallDesign

    Partial Public Class Wall
        ''' <summary>
        ''' The instance check runs on every entry, so each element must be non-null; the array
        ''' itself must be allocated for GetUpperBound.
        ''' </summary>
        Public Shared Sub PerformGFRPconsistencyChecks(ByRef WW() As Wall)
            For I = 0 To WW.GetUpperBound(0)
                WW(I).PerformGFRPconsistencyChecks()
            Next
        End Sub
        Public Sub PerformGFRPconsistencyChecks()
            ' Clamps the material index into the GFRP material list. With three materials, 5
            ' becomes 2 and -1 becomes 0; with an empty list, Max gives 0 and Min with -1 leaves
            ' -1.
            GFRPmatIndex = Min(Max(0, GFRPmatIndex), CountryLookup.Project3D.GFRP_Materials.Count - 1)

            ' Copies the wall's GFRP flag and clamped index into every diaphragm section, so
            ' section-level design uses the wall's material. Walls without diaphragms are left as
            ' they are.
            If Me.Diaphragm IsNot Nothing Then
                For i = 0 To Me.Diaphragm.GetUpperBound(0)
                    Diaphragm(i).UseGFRP = Me.UseGFRP
                    Diaphragm(i).GFRPmatIndex = Me.GFRPmatIndex
                Next
            End If
        End Sub

        ''' <summary>
        ''' Writes a wrapper element named GENNAME with ID1 as an attribute, the array's upper
        ''' bound, then one child per wall whose ID is its zero-based position. A Nothing array
        ''' yields only the wrapper and its attribute.
        ''' </summary>
        Public Shared Sub WriteArrayToXML(ByRef wn As XmlWriter, ByRef WW() As Wall, ByRef GENNAME As String, ByRef ID1 As String)
            wn.WriteStartElement(GENNAME)
            wn.WriteAttributeString(TextDecoder.Decode("", 62228), ID1)
            If WW IsNot Nothing Then
                Dim Counter As Integer = -1
                Dim UB As Integer = WW.GetUpperBound(0)
                ' The upper bound, not the count, is stored, so a one-wall array writes 0.
                wn.WriteElementString(TextDecoder.Decode("", 63286), CStr(UB))
                For Each W1 As Wall In WW
                    ' A missing entry is written as a default Wall so positions stay continuous.
                    ' Only the loop variable is replaced; the array keeps its Nothing.
                    If W1 Is Nothing Then
                        W1 = New Wall()
                    End If
                    ' Counter starts at -1 so the first wall is written with index 0. The integer
                    ' is converted to the string ID the child writer expects.
                    Counter += 1
                    W1.WriteToXML(wn, TextDecoder.Decode("", 59053), Counter)
                Next
            End If
            wn.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Writes one wall as an element named GENNAME with ID1 as an attribute. Scalars are
        ''' converted with CStr and nested objects delegate to their own writers. Writing also
        ''' changes the wall: an empty Tag and a missing Lag_Settings, MyBoxSheet or SecondaryPile
        ''' are filled in before output.
        ''' </summary>
        Public Sub WriteToXML(ByRef wn As XmlWriter, ByRef GENNAME As String, ByRef ID1 As String)
            wn.WriteStartElement(GENNAME)
            wn.WriteAttributeString(TextDecoder.Decode("", 57803), ID1)
            wn.WriteElementString(TextDecoder.Decode("", 57739), CStr(ID))
            ' An empty Tag is replaced by a fixed default that stays on the object after writing.
            If Tag = "" Then
                Tag = TextDecoder.Decode("", 60724)
            End If
            wn.WriteElementString(TextDecoder.Decode("", 58326), Tag)
            ' Lagging settings are the first nested object written, right after ID and Tag. They
            ' are created here if missing so their writer always has an object.
            If Lag_Settings Is Nothing Then
                Lag_Settings = New LaggingDesign.LaggingSettings()
            End If
            ' Counter and UB are reused by the diaphragm block and then by the user beam block,
            ' and each block resets them first.
            Dim Counter, UB As Integer
            Lag_Settings.WriteToXML(wn, TextDecoder.Decode("", 60254), TextDecoder.Decode("", 60000))
            ' CStr formats Doubles and Booleans with the current culture's settings, so these
            ' element values follow that culture's number and Boolean text.
            wn.WriteElementString(TextDecoder.Decode("", 63678), Name)
            wn.WriteElementString(TextDecoder.Decode("", 59251), CStr(WallType))
            wn.WriteElementString(TextDecoder.Decode("", 57892), CStr(PileType))
            wn.WriteElementString(TextDecoder.Decode("", 58836), CStr(WallTypeClassIndex))
            wn.WriteElementString(TextDecoder.Decode("", 63320), CStr(PipeIsCustom))
            wn.WriteElementString(TextDecoder.Decode("", 62766), CStr(PipesIncludeConcreteCap))
            wn.WriteElementString(TextDecoder.Decode("", 62445), CStr(Lb))
            wn.WriteElementString(TextDecoder.Decode("", 57352), CStr(Width))
            wn.WriteElementString(TextDecoder.Decode("", 59638), CStr(S))
            wn.WriteElementString(TextDecoder.Decode("", 58318), CStr(Swater))
            wn.WriteElementString(TextDecoder.Decode("", 62639), CStr(Fc))
            wn.WriteElementString(TextDecoder.Decode("", 62458), CStr(Econc))
            wn.WriteElementString(TextDecoder.Decode("", 58435), CStr(FyRebar))
            wn.WriteElementString(TextDecoder.Decode("", 59601), CStr(Esteel))
            wn.WriteElementString(TextDecoder.Decode("", 57724), CStr(FySteel))
            wn.WriteElementString(TextDecoder.Decode("", 62746), CStr(vP))
            wn.WriteElementString(TextDecoder.Decode("", 59704), CStr(Spass))
            wn.WriteElementString(TextDecoder.Decode("", 60832), CStr(Sact))
            wn.WriteElementString(TextDecoder.Decode("", 57348), CStr(PileOffset))
            wn.WriteElementString(TextDecoder.Decode("", 58914), CStr(PileOffsetRigidBehavior))
            wn.WriteElementString(TextDecoder.Decode("", 61188), CStr(PileOffsetStiffnessFactor))
            wn.WriteElementString(TextDecoder.Decode("", 62667), CStr(UsePileOffset))
            wn.WriteElementString(TextDecoder.Decode("", 57583), CStr(gSteel))
            wn.WriteElementString(TextDecoder.Decode("", 58243), CStr(gConc))
            wn.WriteElementString(TextDecoder.Decode("", 63048), CStr(UseReinforcement))
            wn.WriteElementString(TextDecoder.Decode("", 60435), CStr(UsePlainConcrete))
            wn.WriteElementString(TextDecoder.Decode("", 58829), CStr(FcTP))
            wn.WriteElementString(TextDecoder.Decode("", 60890), CStr(FillWConcrete))
            wn.WriteElementString(TextDecoder.Decode("", 57643), CStr(UseCover))
            wn.WriteElementString(TextDecoder.Decode("", 59931), CStr(UsePipeThread))
            wn.WriteElementString(TextDecoder.Decode("", 60674), CStr(ThreadReduce))
            wn.WriteElementString(TextDecoder.Decode("", 58279), CStr(ConcreteEffectI))
            wn.WriteElementString(TextDecoder.Decode("", 58547), CStr(LxUnbraced_Subgrade))
            wn.WriteElementString(TextDecoder.Decode("", 57562), CStr(ConcMatIndex))
            wn.WriteElementString(TextDecoder.Decode("", 58532), CStr(ConcSteelIndex))
            wn.WriteElementString(TextDecoder.Decode("", 59281), CStr(SteelMatIndex))
            wn.WriteElementString(TextDecoder.Decode("", 58043), CStr(UnreinforcedConcMatIndex))
            wn.WriteElementString(TextDecoder.Decode("", 60702), CStr(TimberMatIndex))
            wn.WriteElementString(TextDecoder.Decode("", 62037), CStr(UseGFRP))
            wn.WriteElementString(TextDecoder.Decode("", 59825), CStr(GFRPmatIndex))
            ' The sheet pile, steel beam, combined sheet section and combined-sheet data are each
            ' handed to a helper writer. Each helper receives the element name and identifier it
            ' places on its own element.
            SheetPileTools.WriteSheetPileToXML(wn, Sheet, TextDecoder.Decode("", 60484), TextDecoder.Decode("", 57573))
            SteelBeamXml.WriteSteelBeamToXML(Beam, wn, TextDecoder.Decode("", 57536), TextDecoder.Decode("", 57536))
            SheetPileTools.WriteSheetPileToXML(wn, CombinedSheet, TextDecoder.Decode("", 59019), TextDecoder.Decode("", 59019))
            SheetPileTools.WriteCombinedSheetPileToXML(wn, CombinedSheetData, TextDecoder.Decode("", 63611), TextDecoder.Decode("", 58045))
            ' The box sheet is created if missing so its writer is always called on an object.
            If MyBoxSheet Is Nothing Then
                MyBoxSheet = New SheetPileModule.SheetPile()
            End If
            MyBoxSheet.WriteToXML(wn, TextDecoder.Decode("", 60674), TextDecoder.Decode("", 61836))
            wn.WriteElementString(TextDecoder.Decode("", 62175), CStr(UseDoubleChannel))
            wn.WriteElementString(TextDecoder.Decode("", 63585), CStr(ChannelOffset))
            wn.WriteElementString(TextDecoder.Decode("", 63628), CStr(SP_ClaysIgnore))
            wn.WriteElementString(TextDecoder.Decode("", 63673), CStr(SP_ClaysM))
            wn.WriteElementString(TextDecoder.Decode("", 59647), CStr(Secant_EmptyPile_Different))
            wn.WriteElementString(TextDecoder.Decode("", 58303), CStr(Secant_EmptyPile_Size))
            wn.WriteElementString(TextDecoder.Decode("", 59839), CStr(Secant_MultipleEmptyPiles))
            wn.WriteElementString(TextDecoder.Decode("", 58104), CStr(Secant_NemptyPiles))
            wn.WriteElementString(TextDecoder.Decode("", 58104), CStr(Secant_NemptyPiles))
            wn.WriteElementString(TextDecoder.Decode("", 59670), CStr(UseMultipleSlabs))
            ' UB is -1 when there are no diaphragms, so the upper bound element is still written
            ' and the section loop below is skipped.
            If Diaphragm IsNot Nothing Then
                UB = Diaphragm.GetUpperBound(0)
            Else
                UB = -1
            End If
            ' The offsets array is written through the shared double-array writer, ahead of the
            ' diaphragm block rather than inside it.
            XmlStore.WriteDoubleArrayToXM(wn, TextDecoder.Decode("", 61820), Offsets, TextDecoder.Decode("", 62963))
            Counter = -1
            ' Diaphragm sections get their own wrapper element. It holds the upper bound first,
            ' then each section written with its zero-based index, and is closed right after the
            ' loop.
            wn.WriteStartElement(TextDecoder.Decode("", 57781))
            wn.WriteAttributeString(TextDecoder.Decode("", 57739), TextDecoder.Decode("", 59311))
            wn.WriteElementString(TextDecoder.Decode("", 61772), CStr(UB))
            If UB >= 0 Then
                For Each D As SectionModule.ConcreteSection In Diaphragm
                    Counter += 1
                    D.WriteConcreteSectionToXML(wn, Counter, TextDecoder.Decode("", 62511))
                Next
            End If
            wn.WriteEndElement()
            ' User beams follow the same pattern: a wrapper element, the upper bound (-1 when the
            ' array is Nothing), then each beam with its index. The wrapper is closed after the
            ' loop.
            wn.WriteStartElement(TextDecoder.Decode("", 60933))
            Counter = -1
            If UserBeams IsNot Nothing Then
                UB = UserBeams.GetUpperBound(0)
            Else
                UB = -1
            End If
            wn.WriteElementString(TextDecoder.Decode("", 61772), CStr(UB))
            If UB >= 0 Then
                For Each UBeam As UnitConversions.UserBeam In UserBeams
                    Counter += 1
                    UnitConversions.WriteUserBeamToXML(wn, UBeam, TextDecoder.Decode("", 57872), Counter)
                Next
            End If
            wn.WriteEndElement()
            wn.WriteElementString(TextDecoder.Decode("", 63265), CStr(LagIndex_Conc))
            wn.WriteElementString(TextDecoder.Decode("", 63282), CStr(LagIndex_Timber))
            wn.WriteElementString(TextDecoder.Decode("", 58954), CStr(LagPosition))
            wn.WriteElementString(TextDecoder.Decode("", 57961), CStr(LagType))
            wn.WriteElementString(TextDecoder.Decode("", 57856), CStr(Lag_SteelFy))
            wn.WriteElementString(TextDecoder.Decode("", 62995), CStr(Lag_SteelT))
            wn.WriteElementString(TextDecoder.Decode("", 63738), CStr(HasReinforcedSecondaryPile))
            ' The secondary pile is created as ConcreteSection(0) when missing, so its section
            ' writer is always called. This also changes the wall.
            If SecondaryPile Is Nothing Then
                SecondaryPile = New SectionModule.ConcreteSection(0)
            End If
            SecondaryPile.WriteConcreteSectionToXML(wn, TextDecoder.Decode("", 60725), TextDecoder.Decode("", 60535))
            ' The vinyl sheet pile and corrugated sheet are created with the wall, so their
            ' writers are called without a check.
            SheetPile.WriteToXML(wn, TextDecoder.Decode("", 62016))
            CorrugatedSheet.WriteToXML(wn, TextDecoder.Decode("", 62406), TextDecoder.Decode("", 60351))
            wn.WriteElementString(TextDecoder.Decode("", 59454), CStr(Permeability))
            ' The FEM mode and the four ratios use ToString; for Integer and Double values this
            ' gives current-culture text like CStr.
            wn.WriteElementString(TextDecoder.Decode("", 59440), FEM3DMODE.ToString())
            wn.WriteElementString(TextDecoder.Decode("", 60786), FEM3D_RATIOI2.ToString())
            wn.WriteElementString(TextDecoder.Decode("", 61948), FEM3D_RATIOI12.ToString())
            wn.WriteElementString(TextDecoder.Decode("", 59228), FEM3D_RATIOA13.ToString())
            wn.WriteElementString(TextDecoder.Decode("", 59366), FEM3D_RATIOA23.ToString())
            ' If USERPLATE is Nothing, the plate element is left out entirely instead of written
            ' empty.
            If USERPLATE IsNot Nothing Then
                USERPLATE.WriteToXML(wn, TextDecoder.Decode("", 62261), TextDecoder.Decode("", 61141))
            End If
            wn.WriteElementString(TextDecoder.Decode("", 59317), CStr(IncludeReinforcementEI))
            wn.WriteElementString(TextDecoder.Decode("", 61255), CStr(SoldierPileIsDrilled))
            wn.WriteElementString(TextDecoder.Decode("", 57376), CStr(PlainConcreteCodeMode))
            wn.WriteElementString(TextDecoder.Decode("", 63562), CStr(HasFillerPile))
            ' Closes the GENNAME element opened at the top. Each nested writer is expected to
            ' close whatever it opened, or this call would close the wrong element.
            wn.WriteEndElement()
        End Sub
    End Class
End Module
