' Loads one helical support from an XML node and removes a support from a pile list. ReadFromXML
' first resets a few fields to defaults. It then walks the node's children by local name,
' assigning scalar properties and rebuilding the subsection list and the stage values. After the
' loop it adjusts the install method by support group, guarantees at least one section and
' regenerates the plate positions. Erase_HelicalSupport drops a pile from the caller's list by
' index, leaving the list unchanged when the index is invalid.
Imports System.Math
Imports HelixPile.MOD_PileClass
Imports HelixPile.MOD_ElementLinear
Imports HelixPile.MOD_SupportClass
Imports HelixPile.MOD_PileFins
Imports HelixPile.MOD_HelicalPile
Imports HelixPile.MOD_DesignSection

Partial Module MOD_Helical

    Partial Public Class Helical_Pile ' a helical support composed by N sections

        '---------------------------------------------------------------------------------
        '                                 ATTRIBUTES
        '---------------------------------------------------------------------------------

        ' properties

        ' group
        '0= Grout Tendon caisson (concrete caisson with inserted prestressing cable)
        '1=Pile in soil
        '2=Single dowel, anchor

        'GEOMETRY

        'bending properties
        'this is only use for imposed moments or distributed loadings otherwise the bending stifness is build in the element

        'SUPPORT DEFINITION

        'UNBRACED INFO

        'plate position in pile and positioning methods :: ALONG THE HELICAL PILE

        '-----------------------

        '---------------------------------------------------------------------------------

        Sub ReadFromXML(ByRef XL As Xml.XmlNode)

            ' Defaults set before parsing, so any element missing from the XML keeps these values.
            kUnbraced = 1#
            ShaftGrout_Offset = 1#
            ShaftGroutLimitLength = False
            Lexternal = 1#
            GeneralType = 0
            PileInstallMethod = -1
            MyTipPlate = New HelicPlatePositioned

            ' This overrides the 0 assigned above, so the effective default group is 1 (pile in
            ' soil). A GeneralType element in the XML still replaces it.
            GeneralType = 1

            ' Children are applied in document order and later elements overwrite earlier ones.
            ' For example, an isHelical element placed after GeneralType forces the group back to
            ' 1. Unrecognised names are ignored.
            For Each l As Xml.XmlNode In XL.ChildNodes
                Dim ub As Integer
                Select Case l.LocalName
                    Case "Name" : Name = l.InnerText
                    Case "IncludeShaftFriction" : IncludeShaftFriction = CBool(l.InnerText)
                    Case "ShaftIsGrouted" : ShaftIsGrouted = CBool(l.InnerText)
                    Case "ShaftGroutDiameter" : ShaftGroutDiameter = CDbl(l.InnerText)

                    Case "GeneralType" : GeneralType = CInt(l.InnerText)
                    Case "Type" : Type = CInt(l.InnerText)
                    Case "Index" : Index = CInt(l.InnerText)

                    Case "Z" : Z = CDbl(l.InnerText)
                    Case "X" : X = CDbl(l.InnerText)
                    Case "Y" : Y = CDbl(l.InnerText)

                    Case "AllowTension" : AllowTension = CBool(l.InnerText)

                    Case "IsPile" : IsPile = CBool(l.InnerText)
                    Case "IsPermanent" : IsPermanent = CBool(l.InnerText)
                    Case "PileInstallMethod" : PileInstallMethod = CInt(l.InnerText)
                    Case "PrecastTypeDriven" : PrecastTypeDriven = CInt(l.InnerText)
                    Case "PileDriveConditions" : PileDriveConditions = CInt(l.InnerText)
                    ' Only a true value sets the plug condition to 1, and false leaves it as it
                    ' was. A later PileTipPlugCondition element overwrites either result.
                    Case "PileTipIsPlugged"
                        If CBool(l.InnerText) Then PileTipPlugCondition = 1
                    Case "PileTipPlugCondition" : PileTipPlugCondition = CInt(l.InnerText)
                    ' With the single-line If, both statements after Then belong to the condition,
                    ' so the group and the install method change only when the value is true.
                    Case "isHelical" : If CBool(l.InnerText) Then GeneralType = 1 : PileInstallMethod = -1
                    Case "SubSections"

                        ' The ID attribute is an upper bound, not a count. For example, ID = 2
                        ' creates three blank sections, indexed 0 to 2. Clear discards any
                        ' sections already held.
                        ub = CInt(l.Attributes.Item("ID").InnerText)

                        Li.Clear()

                        For i As Integer = 0 To ub
                            Li.Add(New Lsection(0, 0))
                        Next

                        ' Each child's own ID picks the section it fills. An ID outside 0..ub
                        ' makes the List index throw, and a child without an ID attribute fails on
                        ' InnerText.
                        For Each n As Xml.XmlNode In l
                            Dim r As Integer = CInt(n.Attributes.Item("ID").InnerText)
                            Select Case n.LocalName
                                Case "SubSectionInput"
                                    For Each p As Xml.XmlNode In n.ChildNodes
                                        Select Case p.LocalName
                                            Case "IsTampered" : Li(r).IsTampered = CBool(p.InnerText)
                                            Case "previousSection" : Li(r).PreviousSection = CInt(p.InnerText)
                                            ' A negative index is stored as 0, so -1 read from the
                                            ' file becomes 0.
                                            Case "NonHelicalINdexes" : Li(r).NonHelicalIndex = CInt(p.InnerText) : Li(r).NonHelicalIndex = Max(Li(r).NonHelicalIndex, 0) 'negative index = not applicable
                                            ' The three lengths are converted to Single, so they
                                            ' keep less precision than the Double fields read
                                            ' elsewhere.
                                            Case "Li.dL" : Li(r).dL = CSng(p.InnerText)
                                            Case "Li.Lf" : Li(r).Lf = CSng(p.InnerText)
                                            Case "Li.Li" : Li(r).Li = CSng(p.InnerText)
                                        End Select
                                    Next
                            End Select
                        Next
                    Case "Stages"
                        ' Negative stage counts are clamped before the resize call. For example,
                        ' -3 is passed on as 0.
                        ub = CInt(l.InnerText)
                        ub = Max(ub, 0)
                        Redim_Support_Nstages(ub)
                    Case "StageParameters"
                        ub = CInt(l.Attributes.Item("ID").InnerText)
                        For Each n As Xml.XmlNode In l
                            ' r indexes IsActive, IsPrestressed and Prestress directly. The
                            ' per-stage arrays must already reach index r when this element is
                            ' read, which depends on an earlier Stages element.
                            Dim r As Integer = CInt(n.Attributes.Item("ID").InnerText)
                            Select Case n.LocalName
                                Case "StageInput"
                                    For Each p As Xml.XmlNode In n.ChildNodes
                                        Select Case p.LocalName
                                            Case "IsActive" : IsActive(r) = CBool(p.InnerText)
                                            Case "IsPrestressed" : IsPrestressed(r) = CBool(p.InnerText)
                                            Case "Prestress" : Prestress(r) = CDbl(p.InnerText)
                                        End Select
                                    Next
                            End Select
                        Next
                    Case "UseProtection" : UseProtection = CBool(l.InnerText)
                    Case "Tgalvanize" : Tgalvanize = CDbl(l.InnerText)
                    Case "ProtectionType" : ProtectionType = CInt(l.InnerText)

                    Case "Angle" : Angle = CDbl(l.InnerText)
                    Case "AnglePlan" : AnglePlan = CDbl(l.InnerText)
                    'bending properties
                    Case "EI" : EI = CDbl(l.InnerText)
                    Case "EA" : EA = CDbl(l.InnerText)

                    Case "S" : S = CDbl(l.InnerText)
                    Case "Lfree" : Lfree = CDbl(l.InnerText)
                    Case "Lfix" : Lfix = CDbl(l.InnerText)
                    Case "Lexternal" : Lexternal = CDbl(l.InnerText)
                    Case "LrcONLY" : LrcONLY = CDbl(l.InnerText)
                    Case "Rfix" : Rfix = CDbl(l.InnerText)

                    Case "LuH" : LuH = CDbl(l.InnerText)
                    Case "LuV" : LuV = CDbl(l.InnerText)
                    Case "UseCustomUnbraced" : UseCustomUnbraced = CBool(l.InnerText)
                    Case "UnbracedMainShaftDoNotUse" : UnbracedMainShaftDoNotUse = CBool(l.InnerText)
                    Case "kUnbraced" : kUnbraced = CDbl(l.InnerText)

                    Case "ShaftGroutLimitLength" : ShaftGroutLimitLength = CBool(l.InnerText)
                    Case "ShaftGrout_Offset" : ShaftGrout_Offset = CDbl(l.InnerText)

                    Case "UseBelledCaisson" : UseBelledCaisson = CBool(l.InnerText)
                    Case "BelledDiam" : BelledDiam = CDbl(l.InnerText)
                    Case "BelledTbase" : BelledTbase = CDbl(l.InnerText)
                    Case "BelledHeight" : BelledHeight = CDbl(l.InnerText)
                    Case "IsNotRedundant" : IsNotRedundant = CBool(l.InnerText)
                    ' Fin arrangements are read by the shared list reader, which fills MyFins from
                    ' this element's children.
                    Case "MyFins" : PileFinModule.PileFinArrangement.ReadListXML(l.ChildNodes, MyFins)

                    'new for pile in soil
                    Case "BottomCleanOutMethod" : BottomCleanOutMethod = CInt(l.InnerText)
                    Case "ConcretePlacementMethod" : ConcretePlacementMethod = CInt(l.InnerText)
                    Case "ConstructionCodeMethod" : ConstructionCodeMethod = CInt(l.InnerText)
                    Case "DeepFoundationTypeCode" : DeepFoundationTypeCode = CInt(l.InnerText)
                    Case "DisplacementLocation" : DisplacementLocation = CInt(l.InnerText)
                    Case "DriveSequenceCode" : DriveSequenceCode = CInt(l.InnerText)
                    Case "DriveSequence2Code" : DriveSequence2Code = CInt(l.InnerText)
                    Case "PileTipTreatment" : PileTipTreatment = CInt(l.InnerText)
                    Case "DrillingFluid" : DrillingFluid = CInt(l.InnerText)
                End Select
            Next

            ' Runs after the whole loop, so it sees the final group. For grout (0), the install
            ' method is raised to at least 1: the default -1 becomes 1, while 3 stays 3. Groups 1
            ' and 2 leave it unchanged.
            Select Case GeneralType  'important
                Case 0 ' Grout 
                    PileInstallMethod = Max(PileInstallMethod, 1)
                Case 1
                Case 2 'cable
            End Select

            ' Li is not cleared at the start, so it is empty here only when no SubSections element
            ' was read and no sections existed before. One default section is then added, so later
            ' code has at least one.
            If Li.Count = 0 Then
                Dim tmp As New Lsection(15, 0)
                Li.Add(tmp)
            End If

            ' Called last so that it works from the fields and sections just read rather than from
            ' earlier values.
            GeneratePlatePositions(True)
        End Sub

        ''' <summary>
        ''' Removes the support at position MyN from MySP. Later piles shift down one index, so
        ''' indexes the caller holds past MyN change by one.
        ''' </summary>
        Sub Erase_HelicalSupport(ByVal MyN As Integer, ByRef MySP As List(Of MOD_PileClass.Pile), ByRef DS As SummaryTableBuilder.DesignSection, ByRef OptionEraseWaleBeams As Boolean)
            Try
                ' An index below 0 or at or beyond the count throws here.
                MySP.RemoveAt(MyN)
            Catch ex As Exception
                ' The exception is swallowed and the list is left as it was, so the caller is not
                ' told that nothing was removed.
                Exit Sub
            End Try
        End Sub

    End Class

End Module
