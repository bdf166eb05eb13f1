Imports DeepEx
Imports OpenTK
Imports OpenTK.Graphics.OpenGL
Imports System.Drawing.Drawing2D
Imports System.Collections.Concurrent


Partial Module SectionModule

    Partial Public Class ConcreteSection


        ' ''''''''''''''''''''''''''''''''''''''''''''''''

        ' ''''''''''''''''''''''''''''''''''''''''''''''''
        'User Rebars

        ' ''''''''''''''''''''''''''''''''''''''''''''''''
        'T-Section Sides Rebar

        'T-Section Flanges Rebars

        'T-Section Web Rebars

    End Class


    '''''''''''''''''''''''''''''''''''''''

    Partial Public Class ConcreteSection


        ''' <summary>
        ''' Parses a section written by SlabToString from startIndex and returns the position after
        ''' the last field consumed, so several sections can be read in sequence from one string.
        ''' Fields must be read in exactly the writer's order. Blocks added in later formats are
        ''' read only when fileVersion reaches the writer's thresholds; otherwise their fields get
        ''' defaults, so an older string still yields a complete section.
        ''' </summary>
        Public Function StringToSlab(ByRef text As String, ByVal startIndex As Integer, ByRef slab As ConcreteSection, ByRef separator As String, ByRef fileVersion As Double) As Integer
            Dim txt As String
            ' Upper bound handed to every GetTextToChar call, so no field read runs past the end
            ' of text.
            Dim lastIndex As Integer = text.Length - BinaryResources.GetInt(0)
            ' Layer counts and layer arrays are reset before any read for two reasons. The header
            ' fields below write into RSbot and RStop at the key 1 slot, and strings older than
            ' the layer block keep these defaults.
            slab.nLbot = BinaryResources.GetInt(1)
            slab.nLtop = BinaryResources.GetInt(1)
            slab.UseMultipleLayers = BinaryResources.GetInt(1) <> 0
            ConcElResetReinforcementLayers(slab, BinaryResources.GetInt(1), BinaryResources.GetInt(1))
            Dim pos As Integer = startIndex
            Dim j As Integer

            ' GetTextToChar only returns the field, so pos is then advanced by the field length
            ' plus the delimiter width. That width is the key 3 value after fields closed by the
            ' decoded terminator and the key 0 value after the separator. Each advance must equal
            ' the delimiter just consumed, or every later field is read from the wrong place.
            txt = UnitConversions.GetTextToChar(text, pos, lastIndex, TextDecoder.Decode("", 61557), BinaryResources.GetInt(0) <> 0)
            slab.Name = txt
            pos = pos + txt.Length + BinaryResources.GetInt(3)
            txt = UnitConversions.GetTextToChar(text, pos, lastIndex, TextDecoder.Decode("", 61557), BinaryResources.GetInt(0) <> 0)
            slab.Section = txt
            pos = pos + txt.Length + BinaryResources.GetInt(3)
            txt = UnitConversions.GetTextToChar(text, pos, lastIndex, separator, BinaryResources.GetInt(0) <> 0)
            slab.Area = CDbl(txt)
            pos = pos + txt.Length + BinaryResources.GetInt(0)
            txt = UnitConversions.GetTextToChar(text, pos, lastIndex, separator, BinaryResources.GetInt(0) <> 0)
            slab.RSbot(BinaryResources.GetInt(1)).SteelArea = CDbl(txt)
            pos = pos + txt.Length + BinaryResources.GetInt(0)
            txt = UnitConversions.GetTextToChar(text, pos, lastIndex, separator, BinaryResources.GetInt(0) <> 0)
            slab.RStop(BinaryResources.GetInt(1)).SteelArea = CDbl(txt)
            pos = pos + txt.Length + BinaryResources.GetInt(0)
            txt = UnitConversions.GetTextToChar(text, pos, lastIndex, separator, BinaryResources.GetInt(0) <> 0)
            slab.FlangeWidth = CDbl(txt)
            pos = pos + txt.Length + BinaryResources.GetInt(0)
            txt = UnitConversions.GetTextToChar(text, pos, lastIndex, separator, BinaryResources.GetInt(0) <> 0)
            slab.WebThickness = CDbl(txt)
            pos = pos + txt.Length + BinaryResources.GetInt(0)
            txt = UnitConversions.GetTextToChar(text, pos, lastIndex, separator, BinaryResources.GetInt(0) <> 0)
            slab.RSbot(BinaryResources.GetInt(1)).CentreCoord = CDbl(txt)
            pos = pos + txt.Length + BinaryResources.GetInt(0)
            txt = UnitConversions.GetTextToChar(text, pos, lastIndex, separator, BinaryResources.GetInt(0) <> 0)
            slab.RStop(BinaryResources.GetInt(1)).CentreCoord = CDbl(txt)
            pos = pos + txt.Length + BinaryResources.GetInt(0)
            txt = UnitConversions.GetTextToChar(text, pos, lastIndex, separator, BinaryResources.GetInt(0) <> 0)
            slab.Height = CDbl(txt)
            pos = pos + txt.Length + BinaryResources.GetInt(0)
            txt = UnitConversions.GetTextToChar(text, pos, lastIndex, separator, BinaryResources.GetInt(0) <> 0)
            slab.ElasticModulus = CDbl(txt)
            pos = pos + txt.Length + BinaryResources.GetInt(0)
            txt = UnitConversions.GetTextToChar(text, pos, lastIndex, separator, BinaryResources.GetInt(0) <> 0)
            slab.ConcreteStrength = CDbl(txt)
            pos = pos + txt.Length + BinaryResources.GetInt(0)
            txt = UnitConversions.GetTextToChar(text, pos, lastIndex, separator, BinaryResources.GetInt(0) <> 0)
            slab.SteelYieldStrength = CDbl(txt)
            pos = pos + txt.Length + BinaryResources.GetInt(0)
            txt = UnitConversions.GetTextToChar(text, pos, lastIndex, separator, BinaryResources.GetInt(0) <> 0)
            slab.Fall = CDbl(txt)
            pos = pos + txt.Length + BinaryResources.GetInt(0)
            txt = UnitConversions.GetTextToChar(text, pos, lastIndex, separator, BinaryResources.GetInt(0) <> 0)
            slab.Fmax = CDbl(txt)
            pos = pos + txt.Length + BinaryResources.GetInt(0)
            ' Three fields are read and thrown away; they are the three False placeholders
            ' SlabToString writes after Fmax.
            txt = UnitConversions.GetTextToChar(text, pos, lastIndex, separator, BinaryResources.GetInt(0) <> 0)
            pos = pos + txt.Length + BinaryResources.GetInt(0)
            txt = UnitConversions.GetTextToChar(text, pos, lastIndex, separator, BinaryResources.GetInt(0) <> 0)
            pos = pos + txt.Length + BinaryResources.GetInt(0)
            txt = UnitConversions.GetTextToChar(text, pos, lastIndex, separator, BinaryResources.GetInt(0) <> 0)
            pos = pos + txt.Length + BinaryResources.GetInt(0)
            txt = UnitConversions.GetTextToChar(text, pos, lastIndex, separator, BinaryResources.GetInt(0) <> 0)
            slab.MomentOfInertiaX = CDbl(txt)
            pos = pos + txt.Length + BinaryResources.GetInt(0)
            txt = UnitConversions.GetTextToChar(text, pos, lastIndex, separator, BinaryResources.GetInt(0) <> 0)
            slab.InertiaY = CDbl(txt)
            pos = pos + txt.Length + BinaryResources.GetInt(0)
            txt = UnitConversions.GetTextToChar(text, pos, lastIndex, separator, BinaryResources.GetInt(0) <> 0)
            slab.Mmax = CDbl(txt)
            pos = pos + txt.Length + BinaryResources.GetInt(0)
            ' The colour is parsed straight into MyColor, so pos advances by the length of the
            ' re-formatted ARGB integer instead of the raw field. The two lengths agree for text
            ' SlabToString produced with ToArgb; for example, opaque black is written and
            ' re-formatted as -16777216.
            slab.MyColor = Color.FromArgb(CInt(UnitConversions.GetTextToChar(text, pos, lastIndex, separator, BinaryResources.GetInt(0) <> 0)))
            txt = slab.MyColor.ToArgb().ToString()
            pos = pos + txt.Length + BinaryResources.GetInt(0)
            txt = UnitConversions.GetTextToChar(text, pos, lastIndex, separator, BinaryResources.GetInt(0) <> 0)
            slab.RSbot(BinaryResources.GetInt(1)).Position2 = CDbl(txt)
            pos = pos + txt.Length + BinaryResources.GetInt(0)
            txt = UnitConversions.GetTextToChar(text, pos, lastIndex, separator, BinaryResources.GetInt(0) <> 0)
            slab.RStop(BinaryResources.GetInt(1)).Position2 = CDbl(txt)
            pos = pos + txt.Length + BinaryResources.GetInt(0)
            txt = UnitConversions.GetTextToChar(text, pos, lastIndex, separator, BinaryResources.GetInt(0) <> 0)
            slab.RSbot(BinaryResources.GetInt(1)).Bar.SteelArea = CDbl(txt)
            pos = pos + txt.Length + BinaryResources.GetInt(0)
            txt = UnitConversions.GetTextToChar(text, pos, lastIndex, separator, BinaryResources.GetInt(0) <> 0)
            slab.RSbot(BinaryResources.GetInt(1)).Bar.Diameter = CDbl(txt)
            pos = pos + txt.Length + BinaryResources.GetInt(0)
            ' The bar name is stored directly, and its length then moves pos, as for the numeric
            ' fields.
            slab.RSbot(BinaryResources.GetInt(1)).Bar.Name = UnitConversions.GetTextToChar(text, pos, lastIndex, separator, BinaryResources.GetInt(0) <> 0)
            txt = slab.RSbot(BinaryResources.GetInt(1)).Bar.Name.ToString()
            pos = pos + txt.Length + BinaryResources.GetInt(0)
            txt = UnitConversions.GetTextToChar(text, pos, lastIndex, separator, BinaryResources.GetInt(0) <> 0)
            slab.RStop(BinaryResources.GetInt(1)).Bar.SteelArea = CDbl(txt)
            pos = pos + txt.Length + BinaryResources.GetInt(0)
            txt = UnitConversions.GetTextToChar(text, pos, lastIndex, separator, BinaryResources.GetInt(0) <> 0)
            slab.RStop(BinaryResources.GetInt(1)).Bar.Diameter = CDbl(txt)
            pos = pos + txt.Length + BinaryResources.GetInt(0)
            slab.RStop(BinaryResources.GetInt(1)).Bar.Name = UnitConversions.GetTextToChar(text, pos, lastIndex, separator, BinaryResources.GetInt(0) <> 0)
            txt = slab.RStop(BinaryResources.GetInt(1)).Bar.Name.ToString()
            pos = pos + txt.Length + BinaryResources.GetInt(0)
            txt = UnitConversions.GetTextToChar(text, pos, lastIndex, separator, BinaryResources.GetInt(0) <> 0)
            slab.FlangeThickness = CDbl(txt)
            pos = pos + txt.Length + BinaryResources.GetInt(0)
            txt = UnitConversions.GetTextToChar(text, pos, lastIndex, separator, BinaryResources.GetInt(0) <> 0)
            ' This reads the second WebThickness copy SlabToString writes and overwrites the value
            ' read earlier.
            slab.WebThickness = CDbl(txt)
            pos = pos + txt.Length + BinaryResources.GetInt(0)
            txt = UnitConversions.GetTextToChar(text, pos, lastIndex, TextDecoder.Decode("", 61557), BinaryResources.GetInt(0) <> 0)
            slab.Weight = CDbl(txt)
            pos = pos + txt.Length + BinaryResources.GetInt(3)

            ' Older strings skip this block and leave ConcMatIndex and RebarMatIndex at whatever
            ' the slab held before the call.
            If fileVersion >= BinaryResources.GetDouble(295) Then
                txt = UnitConversions.GetTextToChar(text, pos, lastIndex, separator, BinaryResources.GetInt(0) <> 0)
                slab.ConcMatIndex = CInt(txt)
                pos = pos + txt.Length + BinaryResources.GetInt(0)
                txt = UnitConversions.GetTextToChar(text, pos, lastIndex, TextDecoder.Decode("", 61557), BinaryResources.GetInt(0) <> 0)
                slab.RebarMatIndex = CInt(txt)
                pos = pos + txt.Length + BinaryResources.GetInt(3)
            End If

            ' Older strings get TreatAsSlab from the key 0 lookup instead.
            If fileVersion >= BinaryResources.GetDouble(639) Then
                txt = UnitConversions.GetTextToChar(text, pos, lastIndex, TextDecoder.Decode("", 61557), BinaryResources.GetInt(0) <> 0)
                slab.TreatAsSlab = CBool(txt)
                pos = pos + txt.Length + BinaryResources.GetInt(3)
            Else
                slab.TreatAsSlab = BinaryResources.GetInt(0) <> 0
            End If

            ' The counts are read first, then ConcElResetReinforcementLayers sizes the layer
            ' arrays to them; this must happen before the loops index RStop(j) and RSbot(j). The
            ' loops run inclusively to the counts because the writer stores upper bounds.
            If fileVersion >= BinaryResources.GetDouble(640) Then
                txt = UnitConversions.GetTextToChar(text, pos, lastIndex, separator, BinaryResources.GetInt(0) <> 0)
                slab.nLtop = CInt(txt)
                pos = pos + txt.Length + BinaryResources.GetInt(0)
                txt = UnitConversions.GetTextToChar(text, pos, lastIndex, separator, BinaryResources.GetInt(0) <> 0)
                slab.nLbot = CInt(txt)
                pos = pos + txt.Length + BinaryResources.GetInt(0)
                txt = UnitConversions.GetTextToChar(text, pos, lastIndex, TextDecoder.Decode("", 61557), BinaryResources.GetInt(0) <> 0)
                slab.UseMultipleLayers = CBool(txt)
                pos = pos + txt.Length + BinaryResources.GetInt(3)
                ConcElResetReinforcementLayers(slab, slab.nLtop, slab.nLbot)
                For j = BinaryResources.GetInt(1) To slab.nLtop Step BinaryResources.GetInt(0)
                    txt = UnitConversions.GetTextToChar(text, pos, lastIndex, separator, BinaryResources.GetInt(0) <> 0)
                    slab.RStop(j).CentreCoord = CDbl(txt)
                    pos = pos + txt.Length + BinaryResources.GetInt(0)
                    txt = UnitConversions.GetTextToChar(text, pos, lastIndex, separator, BinaryResources.GetInt(0) <> 0)
                    slab.RStop(j).Bar.Name = txt
                    pos = pos + txt.Length + BinaryResources.GetInt(0)
                    txt = UnitConversions.GetTextToChar(text, pos, lastIndex, separator, BinaryResources.GetInt(0) <> 0)
                    slab.RStop(j).Bar.SteelArea = CDbl(txt)
                    pos = pos + txt.Length + BinaryResources.GetInt(0)
                    txt = UnitConversions.GetTextToChar(text, pos, lastIndex, separator, BinaryResources.GetInt(0) <> 0)
                    slab.RStop(j).Bar.Diameter = CDbl(txt)
                    pos = pos + txt.Length + BinaryResources.GetInt(0)
                    txt = UnitConversions.GetTextToChar(text, pos, lastIndex, separator, BinaryResources.GetInt(0) <> 0)
                    slab.RStop(j).Position2 = CDbl(txt)
                    pos = pos + txt.Length + BinaryResources.GetInt(0)
                    txt = UnitConversions.GetTextToChar(text, pos, lastIndex, TextDecoder.Decode("", 61557), BinaryResources.GetInt(0) <> 0)
                    slab.RStop(j).SteelArea = CDbl(txt)
                    pos = pos + txt.Length + BinaryResources.GetInt(3)
                    ' The spacing fields get defaults here. The next block overwrites them when
                    ' the string is new enough to carry them.
                    slab.RStop(j).UseSpacing = BinaryResources.GetInt(1) <> 0
                    slab.RStop(j).Space = BinaryResources.GetDouble(92)
                Next
                For j = BinaryResources.GetInt(1) To slab.nLbot Step BinaryResources.GetInt(0)
                    txt = UnitConversions.GetTextToChar(text, pos, lastIndex, separator, BinaryResources.GetInt(0) <> 0)
                    slab.RSbot(j).CentreCoord = CDbl(txt)
                    pos = pos + txt.Length + BinaryResources.GetInt(0)
                    txt = UnitConversions.GetTextToChar(text, pos, lastIndex, separator, BinaryResources.GetInt(0) <> 0)
                    slab.RSbot(j).Bar.Name = txt
                    pos = pos + txt.Length + BinaryResources.GetInt(0)
                    txt = UnitConversions.GetTextToChar(text, pos, lastIndex, separator, BinaryResources.GetInt(0) <> 0)
                    slab.RSbot(j).Bar.SteelArea = CDbl(txt)
                    pos = pos + txt.Length + BinaryResources.GetInt(0)
                    txt = UnitConversions.GetTextToChar(text, pos, lastIndex, separator, BinaryResources.GetInt(0) <> 0)
                    slab.RSbot(j).Bar.Diameter = CDbl(txt)
                    pos = pos + txt.Length + BinaryResources.GetInt(0)
                    txt = UnitConversions.GetTextToChar(text, pos, lastIndex, separator, BinaryResources.GetInt(0) <> 0)
                    slab.RSbot(j).Position2 = CDbl(txt)
                    pos = pos + txt.Length + BinaryResources.GetInt(0)
                    txt = UnitConversions.GetTextToChar(text, pos, lastIndex, TextDecoder.Decode("", 61557), BinaryResources.GetInt(0) <> 0)
                    slab.RSbot(j).SteelArea = CDbl(txt)
                    pos = pos + txt.Length + BinaryResources.GetInt(3)
                    slab.RSbot(j).UseSpacing = BinaryResources.GetInt(1) <> 0
                    slab.RSbot(j).Space = BinaryResources.GetDouble(92)
                Next
            End If

            ' Spacing pairs come after both full layer lists, in the writer's order: every top
            ' layer first, then every bottom layer. GetTextToCharNew advances pos itself through
            ' its ByRef argument, so no manual step follows.
            If fileVersion >= BinaryResources.GetDouble(1857) Then
                For j = BinaryResources.GetInt(1) To slab.nLtop Step BinaryResources.GetInt(0)
                    slab.RStop(j).UseSpacing = CBool(UnitConversions.GetTextToCharNew(text, pos, separator))
                    slab.RStop(j).Space = CDbl(UnitConversions.GetTextToCharNew(text, pos, ChrW(BinaryResources.GetInt(24))))
                Next
                For j = BinaryResources.GetInt(1) To slab.nLbot Step BinaryResources.GetInt(0)
                    slab.RSbot(j).UseSpacing = CBool(UnitConversions.GetTextToCharNew(text, pos, separator))
                    slab.RSbot(j).Space = CDbl(UnitConversions.GetTextToCharNew(text, pos, ChrW(BinaryResources.GetInt(24))))
                Next
            End If

            ' Shear bar and spacings are read only from strings at the key 641 threshold. Older
            ' strings get a decoded default name and the key 8 value for every number.
            If fileVersion >= BinaryResources.GetDouble(641) Then
                txt = UnitConversions.GetTextToChar(text, pos, lastIndex, separator, BinaryResources.GetInt(0) <> 0)
                slab.ShearRebar.SteelArea = CDbl(txt)
                pos = pos + txt.Length + BinaryResources.GetInt(0)
                txt = UnitConversions.GetTextToChar(text, pos, lastIndex, separator, BinaryResources.GetInt(0) <> 0)
                slab.ShearRebar.Diameter = CDbl(txt)
                pos = pos + txt.Length + BinaryResources.GetInt(0)
                txt = UnitConversions.GetTextToChar(text, pos, lastIndex, TextDecoder.Decode("", 61557), BinaryResources.GetInt(0) <> 0)
                slab.ShearRebar.Name = txt
                pos = pos + txt.Length + BinaryResources.GetInt(3)
                txt = UnitConversions.GetTextToChar(text, pos, lastIndex, separator, BinaryResources.GetInt(0) <> 0)
                slab.ShearSpacingHorizontal = CDbl(txt)
                pos = pos + txt.Length + BinaryResources.GetInt(0)
                txt = UnitConversions.GetTextToChar(text, pos, lastIndex, TextDecoder.Decode("", 61557), BinaryResources.GetInt(0) <> 0)
                slab.ShearSpacingVertical = CDbl(txt)
                pos = pos + txt.Length + BinaryResources.GetInt(3)
            Else
                slab.ShearRebar.Name = TextDecoder.Decode("", 60258)
                slab.ShearRebar.SteelArea = BinaryResources.GetDouble(8)
                slab.ShearRebar.Diameter = BinaryResources.GetDouble(8)
                slab.ShearSpacingHorizontal = BinaryResources.GetDouble(8)
                slab.ShearSpacingVertical = BinaryResources.GetDouble(8)
            End If

            ' T-section flags, side bar spacing, side bar and two ReinforcementLayers, read
            ' through helpers that advance pos themselves.
            If fileVersion >= BinaryResources.GetDouble(260) Then
                slab.Tsection_DefineSideBars = CBool(UnitConversions.GetTextToCharNew(text, pos, separator))
                slab.Tsection_HasInnerFlangeReinf = CBool(UnitConversions.GetTextToCharNew(text, pos, separator))
                slab.Tsection_UseWeb2ndLayer = CBool(UnitConversions.GetTextToCharNew(text, pos, ChrW(BinaryResources.GetInt(24))))
                slab.Tsection_RBspace = CDbl(UnitConversions.GetTextToCharNew(text, pos, ChrW(BinaryResources.GetInt(24))))
                SlabDesign.RebarFromString(text, slab.Tsection_RBside, separator, pos)
                ReinforcementLayerFromString(text, pos, slab.Tsection_Web2ndLayer, separator)
                ReinforcementLayerFromString(text, pos, slab.Tsection_InnerFlange, separator)
            Else
                slab.Tsection_DefineSideBars = BinaryResources.GetInt(1) <> 0
                slab.Tsection_HasInnerFlangeReinf = BinaryResources.GetInt(1) <> 0
                slab.Tsection_UseWeb2ndLayer = BinaryResources.GetInt(1) <> 0
                slab.Tsection_RBside = CountryLookup.Rebars(BinaryResources.GetInt(1))
                ' Older strings get a side bar spacing of the table bar's diameter times the key
                ' 95 factor, rounded to the project's DecimalPlaces. Math.Round uses banker's
                ' rounding here, so a product of 31.25 at one decimal place becomes 31.2.
                slab.Tsection_RBspace = Math.Round(CountryLookup.Rebars(BinaryResources.GetInt(1)).Diameter * BinaryResources.GetDouble(95), CountryLookup.Project3D.GeneralInfo.DecimalPlaces)
                slab.Tsection_Web2ndLayer.nBars = BinaryResources.GetInt(3)
                ' The web second layer takes the top face bar at the key 1 slot, so it follows the
                ' bar read from the header above.
                slab.Tsection_Web2ndLayer.Bar = slab.RStop(BinaryResources.GetInt(1)).Bar
            End If

            ' UserRebarsFromString reads the user layers and moves pos through its ByRef argument.
            ' Older strings turn user rebars off and empty the list.
            If fileVersion >= BinaryResources.GetDouble(636) Then
                UserRebarsFromString(text, pos, slab, fileVersion, separator)
            Else
                slab.UseUserRebars = BinaryResources.GetInt(1) <> 0
                slab.UserRebars.Clear()
            End If

            ' Steel beam state is cleared before the version check, so strings older than the key
            ' 637 threshold end with no beams rather than with beams left from an earlier use of
            ' slab.
            slab.HasSteelBeams = BinaryResources.GetInt(1) <> 0
            slab.SteelSecHasConc = BinaryResources.GetInt(1) <> 0
            slab.SteelBeams.Clear()
            Dim beamCount As Integer
            Dim k As Integer
            Dim beam As PositionedSteelBeam
            If fileVersion >= BinaryResources.GetDouble(637) Then
                slab.Dinside = CDbl(UnitConversions.GetTextToCharNew(text, pos, ChrW(BinaryResources.GetInt(24))))
                slab.HasSteelBeams = CBool(UnitConversions.GetTextToCharNew(text, pos, separator))
                slab.SteelSecHasConc = CBool(UnitConversions.GetTextToCharNew(text, pos, ChrW(BinaryResources.GetInt(24))))
                ' The stored value is the writer's last index, which is -1 when it had no beams.
                ' Beams are read only when it is not below the key 1 lookup.
                beamCount = CInt(UnitConversions.GetTextToCharNew(text, pos, ChrW(BinaryResources.GetInt(24))))
                If beamCount >= BinaryResources.GetInt(1) Then
                    For k = BinaryResources.GetInt(1) To beamCount Step BinaryResources.GetInt(0)
                        ' Each beam is read at pos, which PositionedSteelBeamFromString moves past
                        ' the steel section, and beams are added in file order.
                        PositionedSteelBeamFromString(text, separator, pos, beam, fileVersion)
                        slab.SteelBeams.Add(beam)
                    Next
                End If
            End If

            ' The caller continues parsing from this position.
            Return pos
        End Function

        ''' <summary>
        ''' Writes the same fields as ReinforcementLayerToString plus ang1 and ang2, closing each
        ''' group with the decoded terminator. ReinforcementLayerFullFromString reads this exact
        ''' order back.
        ''' </summary>
        Public Function ReinforcementLayerFullToString(ByRef layer As ReinforcementLayer, ByRef separator As String) As String
            Dim txt As String = SlabDesign.RebarToString(layer.Bar, separator)
            txt = txt & CStr(layer.IsCircular) & separator & CStr(layer.nBars) & separator & CStr(layer.Placement) & separator & CStr(layer.Radius) & separator & CStr(layer.X1) & separator & CStr(layer.X2) & separator & CStr(layer.Y1) & separator & CStr(layer.Y2) & TextDecoder.Decode("", 58750)
            txt = txt & CStr(layer.ang1) & separator & CStr(layer.ang2) & TextDecoder.Decode("", 58750)
            Return txt
        End Function

        ''' <summary>
        ''' Reads what ReinforcementLayerFullToString writes. A Nothing layer is replaced by a new
        ''' one, which the caller receives through the ByRef argument. Y2 and ang2 end at ChrW of
        ''' the key 24 value rather than at the separator, matching the ends of the writer's two
        ''' groups.
        ''' </summary>
        Public Sub ReinforcementLayerFullFromString(ByRef text As String, ByRef pos As Integer, ByRef layer As ReinforcementLayer, ByRef separator As String)
            If layer Is Nothing Then
                layer = New ReinforcementLayer()
            End If
            SlabDesign.RebarFromString(text, layer.Bar, separator, pos)
            layer.IsCircular = CBool(UnitConversions.GetTextToCharNew(text, pos, separator))
            layer.nBars = CInt(UnitConversions.GetTextToCharNew(text, pos, separator))
            layer.Placement = CInt(UnitConversions.GetTextToCharNew(text, pos, separator))
            layer.Radius = CDbl(UnitConversions.GetTextToCharNew(text, pos, separator))
            layer.X1 = CDbl(UnitConversions.GetTextToCharNew(text, pos, separator))
            layer.X2 = CDbl(UnitConversions.GetTextToCharNew(text, pos, separator))
            layer.Y1 = CDbl(UnitConversions.GetTextToCharNew(text, pos, separator))
            layer.Y2 = CDbl(UnitConversions.GetTextToCharNew(text, pos, ChrW(BinaryResources.GetInt(24))))
            layer.ang1 = CDbl(UnitConversions.GetTextToCharNew(text, pos, separator))
            layer.ang2 = CDbl(UnitConversions.GetTextToCharNew(text, pos, ChrW(BinaryResources.GetInt(24))))
        End Sub

        ''' <summary>
        ''' Writes the UseUserRebars flag, then the last index of UserRebars, then each layer in
        ''' full form. The reader takes that index before it reads any layer.
        ''' </summary>
        Public Function UserRebarsToString(ByRef slab As ConcreteSection, ByRef fileVersion As Double, ByRef separator As String) As String
            Dim txt As String = Nothing
            ' -1 stays as the written index when UserRebars is Nothing, and then no layer is
            ' written.
            Dim lastIndex As Integer = -1
            ' txt starts as Nothing, which VB concatenation treats as an empty string, so the flag
            ' text begins the result.
            txt = txt & CStr(slab.UseUserRebars) & TextDecoder.Decode("", 59203)
            If slab.UserRebars IsNot Nothing Then
                ' lastIndex is the count minus the key 0 value. Layers are written only when it is
                ' at least the key 1 lookup.
                lastIndex = slab.UserRebars.Count - BinaryResources.GetInt(0)
            End If
            txt = txt & CStr(lastIndex) & TextDecoder.Decode("", 59203)
            If lastIndex >= BinaryResources.GetInt(1) Then
                For k As Integer = BinaryResources.GetInt(1) To lastIndex Step BinaryResources.GetInt(0)
                    txt = txt & ReinforcementLayerFullToString(slab.UserRebars(k), separator)
                Next
            End If
            Return txt
        End Function

    End Class

End Module
