Partial Module SectionModule
    Partial Public Class ConcreteSection


        '-THIS IS GOING TO BE REMOVED


        '-THESE ARE ABOUT TO BE MOVED TO STEELBEAM STRUCTURE
        '-THESE ARE ABOUT TO BE MOVED TO STEELBEAM STRUCTURE

        '*THEESE SHOULD NOT BE HERE ANY MORE
        '*THEESE SHOULD NOT BE HERE ANY MORE


        'ADDED IN VERSION 2.4084

        'ADDED IN VERSION 2.4102-----------------------------------------------------

        'ADDED IN VERSION 2.609-----------------------------------------------------


        Public Sub SlabToString(ByRef text As String, ByRef bsec As ConcreteSection, ByRef sep As String, ByRef version As Double)
            If bsec.Name = "" Then bsec.Name = ""
            If bsec.Section = "" Then bsec.Section = ""
            ' Fields are concatenated in a fixed order that StringToSlab reads back one by one.
            ' Adding, removing or moving a field here shifts every later read unless the reader
            ' changes the same way.
            text = text & bsec.Name & ""
            text = text & bsec.Section & ""
            ' Only index 0 of the top and bottom faces is written in this header. The full layer
            ' lists follow after the layer counts.
            text = text & bsec.Area & sep & bsec.RSbot(0).SteelArea & sep & bsec.RStop(0).SteelArea & sep & bsec.FlangeWidth & sep & bsec.WebThickness & sep & bsec.RSbot(0).CentreCoord & sep & bsec.RStop(0).CentreCoord & sep & bsec.Height & sep & bsec.ElasticModulus & sep & bsec.ConcreteStrength & sep & bsec.SteelYieldStrength & sep
            text = text & bsec.Fall & sep & bsec.Fmax & sep
            Dim AL As Boolean = False
            ' Three False placeholders fill three slots that StringToSlab reads and discards. They
            ' must stay even though no section value goes into them.
            text = text & AL & sep & AL & sep & AL & sep
            ' The colour is stored as its ARGB integer, which StringToSlab turns back into a Color
            ' with Color.FromArgb.
            text = text & bsec.MomentOfInertiaX & sep & bsec.InertiaY & sep & bsec.Mmax & sep & bsec.MyColor.ToArgb & sep & bsec.RSbot(0).Position2 & sep & bsec.RStop(0).Position2 & sep
            If bsec.RSbot(0).Bar.Name = "" Then bsec.RSbot(0).Bar.Name = ""
            If bsec.RStop(0).Bar.Name = "" Then bsec.RStop(0).Bar.Name = ""
            If bsec.ShearRebar.Name = "" Then bsec.ShearRebar.Name = ""
            text = text & bsec.RSbot(0).Bar.SteelArea & sep & bsec.RSbot(0).Bar.Diameter & sep & bsec.RSbot(0).Bar.Name & sep
            text = text & bsec.RStop(0).Bar.SteelArea & sep & bsec.RStop(0).Bar.Diameter & sep & bsec.RStop(0).Bar.Name & sep
            ' WebThickness appears a second time here. StringToSlab reads both copies, and the
            ' later one wins.
            text = text & bsec.FlangeThickness & sep & bsec.WebThickness & sep & bsec.Weight & "" & bsec.ConcMatIndex & sep & bsec.RebarMatIndex & ""
            text = text & bsec.TreatAsSlab & ""
            Dim nTop As Double, nBot As Double
            ' nTop and nBot are upper bounds, not counts, so the loops below run inclusively from
            ' 0. Writing the section also rewrites its nLtop, nLbot and UseMultipleLayers;
            ' UseMultipleLayers becomes true when either upper bound exceeds the key 8 value.
            nTop = bsec.RStop.GetUpperBound(0)
            nBot = bsec.RSbot.GetUpperBound(0)
            bsec.nLtop = nTop : bsec.nLbot = nBot
            If nTop > BinaryResources.GetDouble(8) Or nBot > BinaryResources.GetDouble(8) Then
                bsec.UseMultipleLayers = True
            Else
                bsec.UseMultipleLayers = False

            End If
            text = text & nTop & sep & nBot & sep & bsec.UseMultipleLayers & ""
            Dim n As Integer
            For n = 0 To nTop
                text = text & bsec.RStop(n).CentreCoord & sep & bsec.RStop(n).Bar.Name & sep & bsec.RStop(n).Bar.SteelArea & sep & bsec.RStop(n).Bar.Diameter & sep & bsec.RStop(n).Position2 & sep & bsec.RStop(n).SteelArea & ""
            Next

            For n = 0 To nBot
                text = text & bsec.RSbot(n).CentreCoord & sep & bsec.RSbot(n).Bar.Name & sep & bsec.RSbot(n).Bar.SteelArea & sep & bsec.RSbot(n).Bar.Diameter & sep & bsec.RSbot(n).Position2 & sep & bsec.RSbot(n).SteelArea & ""
            Next
            ' These version gates use the same thresholds as StringToSlab (keys 1857, 260, 636 and
            ' 637). A string written for an older version therefore omits the parts that the
            ' reader fills with defaults for that version.
            If version >= BinaryResources.GetDouble(1857) Then
                For n = 0 To nTop
                    text = text & bsec.RStop(n).UseSpacing & sep & bsec.RStop(n).Space & ""
                Next
                For n = 0 To nBot
                    text = text & bsec.RSbot(n).UseSpacing & sep & bsec.RSbot(n).Space & ""
                Next

            End If


            text = text & bsec.ShearRebar.SteelArea & sep & bsec.ShearRebar.Diameter & sep & bsec.ShearRebar.Name & ""
            text = text & bsec.ShearSpacingHorizontal & sep & bsec.ShearSpacingVertical & ""
            If version >= BinaryResources.GetDouble(260) Then

                'ADDED IN VERSION 2.4102-----------------------------------------------------
                text = text & bsec.Tsection_DefineSideBars & sep & bsec.Tsection_HasInnerFlangeReinf & sep & bsec.Tsection_UseWeb2ndLayer & ""
                text = text & bsec.Tsection_RBspace & ""
                text = text & SlabDesign.RebarToString(bsec.Tsection_RBside, sep)
                text = text & ReinforcementLayerToString(bsec.Tsection_Web2ndLayer, sep)
                text = text & ReinforcementLayerToString(bsec.Tsection_InnerFlange, sep)

            End If
            If version >= BinaryResources.GetDouble(636) Then
                text = text & bsec.UserRebarsToString(bsec, version, sep)
            End If
            If version >= BinaryResources.GetDouble(637) Then
                text = text & bsec.Dinside & ""

                'ADDED IN VERSION 2.609-----------------------------------------------------
                text = text & bsec.HasSteelBeams & sep & bsec.SteelSecHasConc & ""
                ' pSection is the last index, so a section without steel beams writes -1 and no
                ' beam text.
                Dim pSection As Integer = bsec.SteelBeams.Count - 1
                text = text & pSection & ""
                Dim k As Integer
                If pSection >= 0 Then
                    For k = 0 To pSection
                        text = text & bsec.PositionedSteelBeamToString(sep, bsec.SteelBeams(k), version)
                    Next
                End If

            End If
        End Sub

        ''' <summary>
        ''' Because layer is ByRef, a Nothing layer is replaced by a new ReinforcementLayer in the
        ''' caller's field before its values are written. The field order matches
        ''' ReinforcementLayerFromString.
        ''' </summary>
        Public Function ReinforcementLayerToString(ByRef layer As ReinforcementLayer, ByRef separator As String) As String

            If layer Is Nothing Then layer = New ReinforcementLayer

            ReinforcementLayerToString = SlabDesign.RebarToString(layer.Bar, separator) &
                                        layer.IsCircular & separator & layer.nBars & separator & layer.Placement & separator & layer.Radius & separator & layer.X1 & separator & layer.X2 & separator & layer.Y1 & separator & layer.Y2 & ""
        End Function

        ''' <summary>
        ''' Reads the fields in the order ReinforcementLayerToString writes them, with
        ''' GetTextToCharNew moving position past each one. Y2 ends at vbCr rather than at the
        ''' separator.
        ''' </summary>
        Public Sub ReinforcementLayerFromString(ByRef text As String, ByRef position As Integer, ByRef layer As ReinforcementLayer, ByRef separator As String)
            If layer Is Nothing Then layer = New ReinforcementLayer
            SlabDesign.RebarFromString(text, layer.Bar, separator, position)
            layer.IsCircular = CBool(UnitConversions.GetTextToCharNew(text, position, separator))
            layer.nBars = CInt(UnitConversions.GetTextToCharNew(text, position, separator))
            layer.Placement = CInt(UnitConversions.GetTextToCharNew(text, position, separator))
            layer.Radius = CDbl(UnitConversions.GetTextToCharNew(text, position, separator))
            layer.X1 = CDbl(UnitConversions.GetTextToCharNew(text, position, separator))
            layer.X2 = CDbl(UnitConversions.GetTextToCharNew(text, position, separator))
            layer.Y1 = CDbl(UnitConversions.GetTextToCharNew(text, position, separator))
            layer.Y2 = CDbl(UnitConversions.GetTextToCharNew(text, position, vbCr))

        End Sub

        ''' <summary>
        ''' The centroid and interior flag come first. SteelBeamXml.SteelBeamToString then appends
        ''' the steel section to the same result through its ByRef text argument.
        ''' </summary>
        Public Function PositionedSteelBeamToString(ByRef separator As String, ByRef beam As PositionedSteelBeam, ByRef version As Double) As String
            PositionedSteelBeamToString = beam.CentroidX & separator & beam.CentroidY & separator & beam.IsInterior & ""
            SteelBeamXml.SteelBeamToString(PositionedSteelBeamToString, beam.SteelSection, separator, version)
        End Function

        ''' <summary>
        ''' Mirrors PositionedSteelBeamToString. After the three beam fields, StringToSteelBeam
        ''' returns the position after the steel section, which becomes the caller's position.
        ''' </summary>
        Public Sub PositionedSteelBeamFromString(ByRef text As String, ByRef separator As String, ByRef position As Integer, ByRef beam As PositionedSteelBeam, ByRef version As Double)
            beam.CentroidX = UnitConversions.GetTextToCharNew(text, position, separator)
            beam.CentroidY = UnitConversions.GetTextToCharNew(text, position, separator)
            beam.IsInterior = UnitConversions.GetTextToCharNew(text, position, vbCr)
            position = SteelBeamXml.StringToSteelBeam(text, position, beam.SteelSection, separator, version)
        End Sub

    End Class

End Module
