''' <summary>
''' Builds the table of steel design code records and reads it back for element checks.
''' Set_SteelDesign_Codes writes each code's settings into the slot of a passed SteelCode array that
''' a BinaryResources key resolves to, taking every number and flag from BinaryResources.GetInt and
''' GetDouble, and then loops over a range of slots to set Index and the slenderness-check fields.
''' CheckMinSteelCodeBeta reads one record's IsCheckEnabled and MinValue to raise element
''' slenderness limits and swaps one Fy and Fu value for another, so a record left at its defaults
''' has IsCheckEnabled False and changes nothing. UseSteelWorld maps a code index to a country name
''' and a flag, and the Steel_Code enum numbers its codes 0 to 8.
''' </summary>
Module SteelCodes
    ''' <summary>
    ''' The Slot constants are integer keys handed to BinaryResources.GetInt and GetDouble in
    ''' Set_SteelDesign_Codes. Some pick the slot a record lands in, others pick a field value, and
    ''' several do both: SlotNominal picks a slot and every MinValue, SlotMass picks a slot and the
    ''' rounding digits, and SlotThickness picks a slot and one Strength. Changing a number here
    ''' changes which table entry every such call reads.
    ''' </summary>
    Public Const SlotBase As Integer = 0
    Public Const SlotChannel As Integer = 1
    Public Const SlotDeck As Integer = 2
    Public Const SlotEdge As Integer = 3
    Public Const SlotFrame As Integer = 4
    Public Const SlotGauge As Integer = 5
    Public Const SlotHeat As Integer = 6
    Public Const SlotIngot As Integer = 12
    Public Const SlotJoint As Integer = 13
    Public Const SlotKeel As Integer = 14
    Public Const SlotLoad As Integer = 15
    Public Const SlotMass As Integer = 16
    Public Const SlotNominal As Integer = 17
    Public Const SlotOffset As Integer = 18
    Public Const SlotPitch As Integer = 19
    Public Const SlotQuota As Integer = 20
    Public Const SlotRadius As Integer = 21
    Public Const SlotSpan As Integer = 22
    Public Const SlotThickness As Integer = 23
    Public Const SlotUnit As Integer = 24
    Public Const SlotValue As Integer = 25
    Public Const SlotWeight As Integer = 26
    Public Const SlotExtent As Integer = 27
    Public Const SlotYield As Integer = 28
    Public Const SlotZone As Integer = 29
    Public Const SlotAlpha As Integer = 30
    Public Const SlotBeta As Integer = 31
    Public Const SlotGamma As Integer = 32
    Public Const SlotDelta As Integer = 33
    Public Const SlotEpsilon As Integer = 34
    Public Const SlotZeta As Integer = 35
    Public Const SlotEta As Integer = 36
    Public Const SlotTheta As Integer = 37

    ''' <summary>
    ''' One design code's settings. Set_SteelDesign_Codes assigns only the fields named in a
    ''' record's block, so the others keep what the element already held: Nothing, False or 0 in a
    ''' newly created array, or the previous values when the array was filled before.
    ''' </summary>
    Structure SteelCode
        Dim Name As String
        ''' <summary>
        ''' IsService and IsEnabled read keys 0 and 1 in opposite order in every block.
        ''' </summary>
        Dim IsService As Boolean
        Dim IsEnabled As Boolean
        Dim Thickness As Double
        Dim Width As Double
        Dim Height As Double
        Dim Strength As Double
        ''' <summary>
        ''' Set in every block. Some blocks take Yield as a rounded GetDouble(4205) that Ultimate
        ''' then copies, while others read both from their own keys.
        ''' </summary>
        Dim Yield As Double
        Dim Ultimate As Double
        ''' <summary>
        ''' Given the record's own slot number by the final loop of Set_SteelDesign_Codes, for the
        ''' slots that loop reaches.
        ''' </summary>
        Dim Index As Integer
        ''' <summary>
        ''' Weight and Area are set in every block, and some blocks assign them twice with the same
        ''' keys.
        ''' </summary>
        Dim Weight As Double
        Dim Area As Double
        ''' <summary>
        ''' Read together with MinValue by CheckMinSteelCodeBeta: when this is False the check
        ''' changes nothing, and when it is True, MinValue is the floor for element slenderness
        ''' limits.
        ''' </summary>
        Dim IsCheckEnabled As Boolean
        Dim MinValue As Double
        Dim Label As String
        Dim Description As String
        Dim HasLimit As Boolean
        Dim IsCompact As Boolean
        ''' <summary>
        ''' Lower, Upper and Tolerance are set together, in the same blocks that set Kind, Factor
        ''' and Scale.
        ''' </summary>
        Dim Lower As Double
        Dim Upper As Double
        Dim Tolerance As Double
        Dim Kind As Integer
        ''' <summary>
        ''' Decides which key the final loop of Set_SteelDesign_Codes reads IsCheckEnabled from. The
        ''' blocks at keys 72, 73, 77 and 79 take it from key 1, the other blocks that set it take
        ''' it from key 0, and blocks that do not set it keep the element's value.
        ''' </summary>
        Dim UsesAlternate As Boolean
        Dim Factor As Double
        Dim Scale As Double
        ''' <summary>
        ''' Among the blocks, only the one at key 74 sets IsFlagged.
        ''' </summary>
        Dim IsFlagged As Boolean
        ''' <summary>
        ''' Among the blocks, only the one at key 74 sets this, to a new instance on which
        ''' SetCNprofile is then called.
        ''' </summary>
        Dim Profile As AlphaProfiles.Profile
        Dim IsLegacy As Boolean
        ' Read by the filled combined wall's moment capacity (WallDesign.3); no code record sets it: stays False.
        Dim HasRCSolver As Boolean
        ' The steel twin of ConcreteCode.g: a wall of this code takes FS_WallCapacity_Used before
        ' the wall-type rules (SlopeAnalysis.2). No code record sets it: False.
        Dim m As Boolean
    End Structure
    ''' <summary>
    ''' The upper bound is GetInt(256) - 1, so the array holds GetInt(256) elements. When
    ''' Set_SteelDesign_Codes fills this array, every record key must resolve to a slot below that
    ''' count, or the assignment throws IndexOutOfRangeException.
    ''' </summary>
    Public CodeRecords(BinaryResources.GetInt(256) - 1) As SteelCode
    ''' <summary>
    ''' Writes each named code's settings into the slot of list that its key resolves to, then loops
    ''' over slots GetInt(1) to the last record's slot to set Index and reset the check fields.
    ''' Nothing is caught here, so an out-of-range slot or a failing Math.Round throws to the
    ''' caller, with the blocks before it already written.
    ''' </summary>
    Public Sub Set_SteelDesign_Codes(ByRef list() As SteelCode)
        Dim n As Integer = list.GetUpperBound(BinaryResources.GetInt(1))
        '-----------------------DON NON ANCHORABLE
        list(BinaryResources.GetInt(1)).Name = "DON NON ANCHORABLE"
        ' Booleans are stored as GetInt(key) <> 0, so any nonzero table value means True.
        list(BinaryResources.GetInt(1)).IsService = BinaryResources.GetInt(0) <> 0
        ' In every block IsEnabled reads whichever of keys 0 and 1 IsService did not, so the two
        ' flags come out opposite as long as exactly one of those two table values is zero.
        list(BinaryResources.GetInt(1)).IsEnabled = BinaryResources.GetInt(1) <> 0
        ' In this block Thickness, Yield and Ultimate share key 111, Width and Height share key
        ' 199, Weight and Area share key 9, and Strength reads SlotSpan.
        list(BinaryResources.GetInt(1)).Thickness = BinaryResources.GetDouble(111)
        list(BinaryResources.GetInt(1)).Width = BinaryResources.GetDouble(199)
        list(BinaryResources.GetInt(1)).Height = BinaryResources.GetDouble(199)
        list(BinaryResources.GetInt(1)).Strength = BinaryResources.GetDouble(SlotSpan)
        list(BinaryResources.GetInt(1)).Weight = BinaryResources.GetDouble(9)
        list(BinaryResources.GetInt(1)).Area = BinaryResources.GetDouble(9)
        list(BinaryResources.GetInt(1)).IsCheckEnabled = BinaryResources.GetInt(1) <> 0
        ' The IsCheckEnabled and MinValue set here and in the later blocks survive only for slots
        ' the final loop does not reach, because that loop overwrites both.
        list(BinaryResources.GetInt(1)).MinValue = BinaryResources.GetDouble(SlotNominal)
        list(BinaryResources.GetInt(1)).Yield = BinaryResources.GetDouble(111)
        list(BinaryResources.GetInt(1)).Ultimate = BinaryResources.GetDouble(111)

        '-----------------------AISC-FHWA 1.0-2001 METRIC
        list(BinaryResources.GetInt(0)).Name = "AISC-FHWA 1.0-2001 METRIC"
        ' This block and the key 3 block below use identical field keys and differ only in Name,
        ' Label and Description.
        list(BinaryResources.GetInt(0)).IsService = BinaryResources.GetInt(1) <> 0
        list(BinaryResources.GetInt(0)).IsEnabled = BinaryResources.GetInt(0) <> 0
        list(BinaryResources.GetInt(0)).Thickness = BinaryResources.GetDouble(251)
        list(BinaryResources.GetInt(0)).Width = BinaryResources.GetDouble(247)
        list(BinaryResources.GetInt(0)).Height = BinaryResources.GetDouble(247)
        list(BinaryResources.GetInt(0)).Strength = BinaryResources.GetDouble(111)
        list(BinaryResources.GetInt(0)).Weight = BinaryResources.GetDouble(52)
        list(BinaryResources.GetInt(0)).Area = BinaryResources.GetDouble(475)
        list(BinaryResources.GetInt(0)).IsCheckEnabled = BinaryResources.GetInt(1) <> 0
        list(BinaryResources.GetInt(0)).MinValue = BinaryResources.GetDouble(SlotNominal)
        list(BinaryResources.GetInt(0)).Yield = BinaryResources.GetDouble(247)
        list(BinaryResources.GetInt(0)).Ultimate = BinaryResources.GetDouble(155)
        ' HasLimit, Label and Description are set only in the blocks at keys 0, 3, 2 and SlotLoad,
        ' and each of these gives Label and Description the same text.
        list(BinaryResources.GetInt(0)).HasLimit = BinaryResources.GetInt(1) <> 0
        list(BinaryResources.GetInt(0)).Label = "M22"
        list(BinaryResources.GetInt(0)).Description = "M22"

        '---------------------------------AISC-ASD89
        list(BinaryResources.GetInt(3)).Name = "AISC-ASD89"
        list(BinaryResources.GetInt(3)).IsService = BinaryResources.GetInt(1) <> 0
        list(BinaryResources.GetInt(3)).IsEnabled = BinaryResources.GetInt(0) <> 0
        list(BinaryResources.GetInt(3)).Thickness = BinaryResources.GetDouble(251)
        list(BinaryResources.GetInt(3)).Width = BinaryResources.GetDouble(247)
        list(BinaryResources.GetInt(3)).Height = BinaryResources.GetDouble(247)
        list(BinaryResources.GetInt(3)).Strength = BinaryResources.GetDouble(111)
        list(BinaryResources.GetInt(3)).Weight = BinaryResources.GetDouble(52)
        list(BinaryResources.GetInt(3)).Area = BinaryResources.GetDouble(475)
        list(BinaryResources.GetInt(3)).IsCheckEnabled = BinaryResources.GetInt(1) <> 0
        list(BinaryResources.GetInt(3)).MinValue = BinaryResources.GetDouble(SlotNominal)
        list(BinaryResources.GetInt(3)).Yield = BinaryResources.GetDouble(247)
        list(BinaryResources.GetInt(3)).Ultimate = BinaryResources.GetDouble(155)
        list(BinaryResources.GetInt(3)).HasLimit = BinaryResources.GetInt(1) <> 0
        list(BinaryResources.GetInt(3)).Label = "M27"
        list(BinaryResources.GetInt(3)).Description = "M27"

        '--------------------------------AISC-LRFD99
        list(BinaryResources.GetInt(2)).Name = "AISC-LRFD99"
        ' Key 2 swaps the IsService and IsEnabled keys relative to keys 0 and 3. Thickness, Width,
        ' Height and Yield share key 177, Strength reads SlotThickness, and Weight and Area share
        ' key 9.
        list(BinaryResources.GetInt(2)).IsService = BinaryResources.GetInt(0) <> 0
        list(BinaryResources.GetInt(2)).IsEnabled = BinaryResources.GetInt(1) <> 0
        list(BinaryResources.GetInt(2)).Thickness = BinaryResources.GetDouble(177)
        list(BinaryResources.GetInt(2)).Width = BinaryResources.GetDouble(177)
        list(BinaryResources.GetInt(2)).Height = BinaryResources.GetDouble(177)
        list(BinaryResources.GetInt(2)).Strength = BinaryResources.GetDouble(SlotThickness)
        list(BinaryResources.GetInt(2)).Weight = BinaryResources.GetDouble(9)
        list(BinaryResources.GetInt(2)).Area = BinaryResources.GetDouble(9)
        list(BinaryResources.GetInt(2)).IsCheckEnabled = BinaryResources.GetInt(1) <> 0
        list(BinaryResources.GetInt(2)).MinValue = BinaryResources.GetDouble(SlotNominal)
        list(BinaryResources.GetInt(2)).Yield = BinaryResources.GetDouble(177)
        list(BinaryResources.GetInt(2)).Ultimate = BinaryResources.GetDouble(155)
        list(BinaryResources.GetInt(2)).HasLimit = BinaryResources.GetInt(1) <> 0
        list(BinaryResources.GetInt(2)).Label = "M26"
        list(BinaryResources.GetInt(2)).Description = "M26"

        '----------------------------------CAN/CSA-S16-09 METRIC
        list(BinaryResources.GetInt(SlotLoad)).Name = "CAN/CSA-S16-09 METRIC"
        list(BinaryResources.GetInt(SlotLoad)).IsService = BinaryResources.GetInt(1) <> 0
        list(BinaryResources.GetInt(SlotLoad)).IsEnabled = BinaryResources.GetInt(0) <> 0
        list(BinaryResources.GetInt(SlotLoad)).Thickness = BinaryResources.GetDouble(251)
        list(BinaryResources.GetInt(SlotLoad)).Width = BinaryResources.GetDouble(9)
        list(BinaryResources.GetInt(SlotLoad)).Height = BinaryResources.GetDouble(9)
        list(BinaryResources.GetInt(SlotLoad)).Strength = BinaryResources.GetDouble(111)
        list(BinaryResources.GetInt(SlotLoad)).Weight = BinaryResources.GetDouble(52)
        list(BinaryResources.GetInt(SlotLoad)).Area = BinaryResources.GetDouble(475)
        list(BinaryResources.GetInt(SlotLoad)).IsCheckEnabled = BinaryResources.GetInt(1) <> 0
        list(BinaryResources.GetInt(SlotLoad)).MinValue = BinaryResources.GetDouble(SlotNominal)
        list(BinaryResources.GetInt(SlotLoad)).Yield = BinaryResources.GetDouble(247)
        list(BinaryResources.GetInt(SlotLoad)).Ultimate = BinaryResources.GetDouble(155)
        list(BinaryResources.GetInt(SlotLoad)).HasLimit = BinaryResources.GetInt(1) <> 0
        list(BinaryResources.GetInt(SlotLoad)).Label = "M22"
        list(BinaryResources.GetInt(SlotLoad)).Description = "M22"
        list(BinaryResources.GetInt(SlotLoad)).Weight = BinaryResources.GetDouble(52)
        list(BinaryResources.GetInt(SlotLoad)).Area = BinaryResources.GetDouble(475)
        list(BinaryResources.GetInt(SlotLoad)).IsCheckEnabled = BinaryResources.GetInt(1) <> 0
        list(BinaryResources.GetInt(SlotLoad)).MinValue = BinaryResources.GetDouble(SlotNominal)
        list(BinaryResources.GetInt(SlotLoad)).Yield = BinaryResources.GetDouble(247)
        list(BinaryResources.GetInt(SlotLoad)).Ultimate = BinaryResources.GetDouble(155)
        list(BinaryResources.GetInt(SlotLoad)).HasLimit = BinaryResources.GetInt(1) <> 0
        list(BinaryResources.GetInt(SlotLoad)).Label = "M22"
        list(BinaryResources.GetInt(SlotLoad)).Description = "M22"

        '-----------------------------------------------EUROCODE-NEN 1.0-2001
        n = BinaryResources.GetInt(SlotNominal)
        list(n).Name = "EUROCODE-NEN 1.0-2001"
        list(n).IsService = BinaryResources.GetInt(1) <> 0
        list(n).IsEnabled = BinaryResources.GetInt(0) <> 0
        ' The blocks at SlotNominal and keys 70, 75, 78 and 81 use identical field keys and differ
        ' only in Name: 247 for Thickness, Width, Height and Yield, 111 for Strength, 51 and 230
        ' for Weight and Area, and 155 for Ultimate.
        list(n).Thickness = BinaryResources.GetDouble(247)
        list(n).Width = BinaryResources.GetDouble(247)
        list(n).Height = BinaryResources.GetDouble(247)
        list(n).Strength = BinaryResources.GetDouble(111)
        list(n).Weight = BinaryResources.GetDouble(51)
        list(n).Area = BinaryResources.GetDouble(230)
        list(n).IsCheckEnabled = BinaryResources.GetInt(1) <> 0
        list(n).MinValue = BinaryResources.GetDouble(SlotNominal)
        list(n).Yield = BinaryResources.GetDouble(247)
        list(n).Ultimate = BinaryResources.GetDouble(155)

        '-----------------------------------------AISI 2007-2012
        n = BinaryResources.GetInt(SlotMass)
        list(n).Name = "AISI 2007-2012"
        list(n).IsService = BinaryResources.GetInt(1) <> 0
        list(n).IsEnabled = BinaryResources.GetInt(0) <> 0
        list(n).Thickness = BinaryResources.GetDouble(251)
        list(n).Width = BinaryResources.GetDouble(9)
        list(n).Height = BinaryResources.GetDouble(9)
        list(n).Strength = BinaryResources.GetDouble(111)
        ' This is the first block with Lower, Upper, Tolerance, Kind, Factor and Scale. In every
        ' block that sets them, Factor reads SlotSpan and Scale reads key 234.
        list(n).Lower = BinaryResources.GetDouble(9)
        list(n).Upper = BinaryResources.GetDouble(9)
        list(n).Tolerance = BinaryResources.GetDouble(50)
        list(n).IsCheckEnabled = BinaryResources.GetInt(0) <> 0
        list(n).MinValue = BinaryResources.GetDouble(SlotNominal)
        list(n).UsesAlternate = BinaryResources.GetInt(0) <> 0
        ' Kind comes straight from GetInt. The blocks use keys 0, 1 and 3, and this one uses key
        ' 1.
        list(n).Kind = BinaryResources.GetInt(1)
        list(n).Factor = BinaryResources.GetDouble(SlotSpan)
        list(n).Scale = BinaryResources.GetDouble(234)
        list(n).Weight = BinaryResources.GetDouble(9)
        list(n).Area = BinaryResources.GetDouble(9)
        ' Yield is GetDouble(4205) rounded to GetInt(SlotMass) decimal places, and Ultimate then
        ' copies it, so Yield must be assigned first. Math.Round throws
        ' ArgumentOutOfRangeException when the digit count is below 0 or above 15, and it rounds
        ' midpoints to even, so 2.25 to one place gives 2.2. The same rounded pair recurs in the
        ' later blocks that set Kind, except key 74.
        list(n).Yield = Math.Round(BinaryResources.GetDouble(4205), BinaryResources.GetInt(SlotMass))
        list(n).Ultimate = list(n).Yield

        '--------------------------------AISI-ASD96
        n = BinaryResources.GetInt(SlotThickness)
        list(n).Name = "AISI-ASD96"
        list(n).IsService = BinaryResources.GetInt(1) <> 0
        list(n).IsEnabled = BinaryResources.GetInt(0) <> 0
        list(n).Thickness = BinaryResources.GetDouble(251)
        list(n).Width = BinaryResources.GetDouble(9)
        list(n).Height = BinaryResources.GetDouble(9)
        list(n).Strength = BinaryResources.GetDouble(111)
        ' Only this block sets IsCompact; every other record keeps the element's value. Apart from
        ' it, this block and the SlotUnit block use the same keys, with Lower and Upper both from
        ' key 681.
        list(n).IsCompact = BinaryResources.GetInt(0) <> 0
        list(n).Lower = BinaryResources.GetDouble(681)
        list(n).Upper = BinaryResources.GetDouble(681)
        list(n).Tolerance = BinaryResources.GetDouble(50)
        list(n).UsesAlternate = BinaryResources.GetInt(0) <> 0
        list(n).Kind = BinaryResources.GetInt(3)
        list(n).Factor = BinaryResources.GetDouble(SlotSpan)
        list(n).Scale = BinaryResources.GetDouble(234)
        list(n).Weight = BinaryResources.GetDouble(9)
        list(n).Area = BinaryResources.GetDouble(9)
        list(n).IsCheckEnabled = BinaryResources.GetInt(0) <> 0
        list(n).MinValue = BinaryResources.GetDouble(SlotNominal)
        list(n).Yield = Math.Round(BinaryResources.GetDouble(4205), BinaryResources.GetInt(SlotMass))
        list(n).Ultimate = list(n).Yield
        list(n).Weight = BinaryResources.GetDouble(9)
        list(n).Area = BinaryResources.GetDouble(9)

        '--------------------------------------AISI-LRFD99-LIGHTGAGE
        n = BinaryResources.GetInt(SlotUnit)
        list(n).Name = "AISI-LRFD99-LIGHTGAGE"
        list(n).IsService = BinaryResources.GetInt(1) <> 0
        list(n).IsEnabled = BinaryResources.GetInt(0) <> 0
        list(n).Thickness = BinaryResources.GetDouble(251)
        list(n).Width = BinaryResources.GetDouble(9)
        list(n).Height = BinaryResources.GetDouble(9)
        list(n).Strength = BinaryResources.GetDouble(111)
        list(n).Lower = BinaryResources.GetDouble(681)
        list(n).Upper = BinaryResources.GetDouble(681)
        list(n).Tolerance = BinaryResources.GetDouble(50)
        list(n).UsesAlternate = BinaryResources.GetInt(0) <> 0
        list(n).Kind = BinaryResources.GetInt(3)
        list(n).Factor = BinaryResources.GetDouble(SlotSpan)
        list(n).Scale = BinaryResources.GetDouble(234)
        list(n).Weight = BinaryResources.GetDouble(9)
        list(n).Area = BinaryResources.GetDouble(9)
        list(n).IsCheckEnabled = BinaryResources.GetInt(0) <> 0
        list(n).MinValue = BinaryResources.GetDouble(SlotNominal)
        list(n).Yield = Math.Round(BinaryResources.GetDouble(4205), BinaryResources.GetInt(SlotMass))
        list(n).Ultimate = list(n).Yield
        list(n).Weight = BinaryResources.GetDouble(9)
        list(n).Area = BinaryResources.GetDouble(9)

        '-------------------------------AISI-ASD90
        n = BinaryResources.GetInt(SlotValue)
        ' The blocks at SlotValue, SlotExtent, SlotKeel and key 42 use identical field keys and
        ' differ only in Name. SlotWeight differs from them only in Tolerance (key 102), and
        ' SlotYield only in Kind (key 0).
        list(n).Name = "AISI-ASD90"
        list(n).IsService = BinaryResources.GetInt(1) <> 0
        list(n).IsEnabled = BinaryResources.GetInt(0) <> 0
        list(n).Thickness = BinaryResources.GetDouble(251)
        list(n).Width = BinaryResources.GetDouble(9)
        list(n).Height = BinaryResources.GetDouble(9)
        list(n).Strength = BinaryResources.GetDouble(111)
        list(n).Lower = BinaryResources.GetDouble(9)
        list(n).Upper = BinaryResources.GetDouble(9)
        list(n).Tolerance = BinaryResources.GetDouble(50)
        list(n).UsesAlternate = BinaryResources.GetInt(0) <> 0
        list(n).Kind = BinaryResources.GetInt(3)
        list(n).Factor = BinaryResources.GetDouble(SlotSpan)
        list(n).Scale = BinaryResources.GetDouble(234)
        list(n).Weight = BinaryResources.GetDouble(9)
        list(n).Area = BinaryResources.GetDouble(9)
        list(n).IsCheckEnabled = BinaryResources.GetInt(0) <> 0
        list(n).MinValue = BinaryResources.GetDouble(SlotNominal)
        list(n).Yield = Math.Round(BinaryResources.GetDouble(4205), BinaryResources.GetInt(SlotMass))
        list(n).Ultimate = list(n).Yield
        list(n).Weight = BinaryResources.GetDouble(9)
        list(n).Area = BinaryResources.GetDouble(9)

        '-----------------------------------NBE 365 Israel Code
        n = BinaryResources.GetInt(SlotWeight)
        list(n).Name = "NBE 365 Israel Code"
        list(n).IsService = BinaryResources.GetInt(1) <> 0
        list(n).IsEnabled = BinaryResources.GetInt(0) <> 0
        list(n).Thickness = BinaryResources.GetDouble(251)
        list(n).Width = BinaryResources.GetDouble(9)
        list(n).Height = BinaryResources.GetDouble(9)
        list(n).Strength = BinaryResources.GetDouble(111)
        list(n).Lower = BinaryResources.GetDouble(9)
        list(n).Upper = BinaryResources.GetDouble(9)
        list(n).Tolerance = BinaryResources.GetDouble(102)
        list(n).UsesAlternate = BinaryResources.GetInt(0) <> 0
        list(n).Kind = BinaryResources.GetInt(3)
        list(n).Factor = BinaryResources.GetDouble(SlotSpan)
        list(n).Scale = BinaryResources.GetDouble(234)
        list(n).Weight = BinaryResources.GetDouble(9)
        list(n).Area = BinaryResources.GetDouble(9)
        list(n).IsCheckEnabled = BinaryResources.GetInt(0) <> 0
        list(n).MinValue = BinaryResources.GetDouble(SlotNominal)
        list(n).Yield = Math.Round(BinaryResources.GetDouble(4205), BinaryResources.GetInt(SlotMass))
        list(n).Ultimate = list(n).Yield
        list(n).Weight = BinaryResources.GetDouble(9)
        list(n).Area = BinaryResources.GetDouble(9)

        '------------------------------------EAK 2000
        n = BinaryResources.GetInt(SlotExtent)
        list(n).Name = "EAK 2000"
        list(n).IsService = BinaryResources.GetInt(1) <> 0
        list(n).IsEnabled = BinaryResources.GetInt(0) <> 0
        list(n).Thickness = BinaryResources.GetDouble(251)
        list(n).Width = BinaryResources.GetDouble(9)
        list(n).Height = BinaryResources.GetDouble(9)
        list(n).Strength = BinaryResources.GetDouble(111)
        list(n).Lower = BinaryResources.GetDouble(9)
        list(n).Upper = BinaryResources.GetDouble(9)
        list(n).Tolerance = BinaryResources.GetDouble(50)
        list(n).UsesAlternate = BinaryResources.GetInt(0) <> 0
        list(n).Kind = BinaryResources.GetInt(3)
        list(n).Factor = BinaryResources.GetDouble(SlotSpan)
        list(n).Scale = BinaryResources.GetDouble(234)
        list(n).Weight = BinaryResources.GetDouble(9)
        list(n).Area = BinaryResources.GetDouble(9)
        list(n).IsCheckEnabled = BinaryResources.GetInt(0) <> 0
        list(n).MinValue = BinaryResources.GetDouble(SlotNominal)
        list(n).Yield = Math.Round(BinaryResources.GetDouble(4205), BinaryResources.GetInt(SlotMass))
        list(n).Ultimate = list(n).Yield
        list(n).Weight = BinaryResources.GetDouble(9)
        list(n).Area = BinaryResources.GetDouble(9)

        '------------------------------SIA 263-2003
        n = BinaryResources.GetInt(SlotYield)
        list(n).Name = "SIA 263-2003"
        list(n).IsService = BinaryResources.GetInt(1) <> 0
        list(n).IsEnabled = BinaryResources.GetInt(0) <> 0
        list(n).Thickness = BinaryResources.GetDouble(251)
        list(n).Width = BinaryResources.GetDouble(9)
        list(n).Height = BinaryResources.GetDouble(9)
        list(n).Strength = BinaryResources.GetDouble(111)
        list(n).Lower = BinaryResources.GetDouble(9)
        list(n).Upper = BinaryResources.GetDouble(9)
        list(n).Tolerance = BinaryResources.GetDouble(50)
        list(n).UsesAlternate = BinaryResources.GetInt(0) <> 0
        ' Kind key 0 appears here and in the key 69 block, which matches this block apart from
        ' Name.
        list(n).Kind = BinaryResources.GetInt(0)
        list(n).Factor = BinaryResources.GetDouble(SlotSpan)
        list(n).Scale = BinaryResources.GetDouble(234)
        list(n).Weight = BinaryResources.GetDouble(9)
        list(n).Area = BinaryResources.GetDouble(9)
        list(n).IsCheckEnabled = BinaryResources.GetInt(0) <> 0
        list(n).MinValue = BinaryResources.GetDouble(SlotNominal)
        list(n).Yield = Math.Round(BinaryResources.GetDouble(4205), BinaryResources.GetInt(SlotMass))
        list(n).Ultimate = list(n).Yield
        list(n).Weight = BinaryResources.GetDouble(9)
        list(n).Area = BinaryResources.GetDouble(9)

        '----------------------------Gauge Cold-formed Section C Profile
        n = BinaryResources.GetInt(SlotKeel)
        list(n).Name = "Gauge Cold-formed Section C Profile"
        list(n).IsService = BinaryResources.GetInt(1) <> 0
        list(n).IsEnabled = BinaryResources.GetInt(0) <> 0
        list(n).Thickness = BinaryResources.GetDouble(251)
        list(n).Width = BinaryResources.GetDouble(9)
        list(n).Height = BinaryResources.GetDouble(9)
        list(n).Strength = BinaryResources.GetDouble(111)
        list(n).Lower = BinaryResources.GetDouble(9)
        list(n).Upper = BinaryResources.GetDouble(9)
        list(n).Tolerance = BinaryResources.GetDouble(50)
        list(n).UsesAlternate = BinaryResources.GetInt(0) <> 0
        list(n).Kind = BinaryResources.GetInt(3)
        list(n).Factor = BinaryResources.GetDouble(SlotSpan)
        list(n).Scale = BinaryResources.GetDouble(234)
        list(n).Weight = BinaryResources.GetDouble(9)
        list(n).Area = BinaryResources.GetDouble(9)
        list(n).IsCheckEnabled = BinaryResources.GetInt(0) <> 0
        list(n).MinValue = BinaryResources.GetDouble(SlotNominal)
        list(n).Yield = Math.Round(BinaryResources.GetDouble(4205), BinaryResources.GetInt(SlotMass))
        list(n).Ultimate = list(n).Yield
        list(n).Weight = BinaryResources.GetDouble(9)
        list(n).Area = BinaryResources.GetDouble(9)

        '---------------------------------------------------EN 1993-1-1 Romania 2007
        n = BinaryResources.GetInt(66)
        list(n).Name = "EN 1993-1-1 Romania 2007"
        list(n).IsService = BinaryResources.GetInt(1) <> 0
        list(n).IsEnabled = BinaryResources.GetInt(0) <> 0
        list(n).Thickness = BinaryResources.GetDouble(251)
        list(n).Width = BinaryResources.GetDouble(9)
        list(n).Height = BinaryResources.GetDouble(9)
        list(n).Strength = BinaryResources.GetDouble(111)
        ' Lower 102, Upper 51 and Tolerance 4 set this block apart from the SlotValue group; the
        ' key 79 block shares its Lower and Upper keys.
        list(n).Lower = BinaryResources.GetDouble(102)
        list(n).Upper = BinaryResources.GetDouble(51)
        list(n).Tolerance = BinaryResources.GetDouble(4)
        list(n).UsesAlternate = BinaryResources.GetInt(0) <> 0
        list(n).Kind = BinaryResources.GetInt(3)
        list(n).Factor = BinaryResources.GetDouble(SlotSpan)
        list(n).Scale = BinaryResources.GetDouble(234)
        list(n).Weight = BinaryResources.GetDouble(9)
        list(n).Area = BinaryResources.GetDouble(9)
        list(n).IsCheckEnabled = BinaryResources.GetInt(0) <> 0
        list(n).MinValue = BinaryResources.GetDouble(SlotNominal)
        list(n).Yield = Math.Round(BinaryResources.GetDouble(4205), BinaryResources.GetInt(SlotMass))
        list(n).Ultimate = list(n).Yield
        list(n).Weight = BinaryResources.GetDouble(9)
        list(n).Area = BinaryResources.GetDouble(9)

        '-------------------------------------------------Chinese Code GB50205-2001 Pure Steel
        n = BinaryResources.GetInt(42)
        list(n).Name = "Chinese Code GB50205-2001 (Pure Steel)"
        list(n).IsService = BinaryResources.GetInt(1) <> 0
        list(n).IsEnabled = BinaryResources.GetInt(0) <> 0
        list(n).Thickness = BinaryResources.GetDouble(251)
        list(n).Width = BinaryResources.GetDouble(9)
        list(n).Height = BinaryResources.GetDouble(9)
        list(n).Strength = BinaryResources.GetDouble(111)
        list(n).Lower = BinaryResources.GetDouble(9)
        list(n).Upper = BinaryResources.GetDouble(9)
        list(n).Tolerance = BinaryResources.GetDouble(50)
        list(n).UsesAlternate = BinaryResources.GetInt(0) <> 0
        list(n).Kind = BinaryResources.GetInt(3)
        list(n).Factor = BinaryResources.GetDouble(SlotSpan)
        list(n).Scale = BinaryResources.GetDouble(234)
        list(n).Weight = BinaryResources.GetDouble(9)
        list(n).Area = BinaryResources.GetDouble(9)
        list(n).IsCheckEnabled = BinaryResources.GetInt(0) <> 0
        list(n).MinValue = BinaryResources.GetDouble(SlotNominal)
        list(n).Yield = Math.Round(BinaryResources.GetDouble(4205), BinaryResources.GetInt(SlotMass))
        list(n).Ultimate = list(n).Yield
        list(n).Weight = BinaryResources.GetDouble(9)
        list(n).Area = BinaryResources.GetDouble(9)

        '-----------------------------------------EN 1993-1-1 (Recommended)
        n = BinaryResources.GetInt(67)
        list(n).Name = "EN 1993-1-1 (Recommended)"
        list(n).IsService = BinaryResources.GetInt(1) <> 0
        list(n).IsEnabled = BinaryResources.GetInt(0) <> 0
        list(n).Thickness = BinaryResources.GetDouble(251)
        list(n).Width = BinaryResources.GetDouble(9)
        list(n).Height = BinaryResources.GetDouble(9)
        list(n).Strength = BinaryResources.GetDouble(111)
        list(n).Lower = BinaryResources.GetDouble(9)
        ' Keys 67 and 68 use identical field keys and differ from the SlotValue group only in
        ' Upper, which reads key 102.
        list(n).Upper = BinaryResources.GetDouble(102)
        list(n).Tolerance = BinaryResources.GetDouble(50)
        list(n).UsesAlternate = BinaryResources.GetInt(0) <> 0
        list(n).Kind = BinaryResources.GetInt(3)
        list(n).Factor = BinaryResources.GetDouble(SlotSpan)
        list(n).Scale = BinaryResources.GetDouble(234)
        list(n).Weight = BinaryResources.GetDouble(9)
        list(n).Area = BinaryResources.GetDouble(9)
        list(n).IsCheckEnabled = BinaryResources.GetInt(0) <> 0
        list(n).MinValue = BinaryResources.GetDouble(SlotNominal)
        list(n).Yield = Math.Round(BinaryResources.GetDouble(4205), BinaryResources.GetInt(SlotMass))
        list(n).Ultimate = list(n).Yield
        list(n).Weight = BinaryResources.GetDouble(9)
        list(n).Area = BinaryResources.GetDouble(9)

        '-----------------------------------------EN 1993-1-1-Finnish National Annex
        n = BinaryResources.GetInt(68)
        list(n).Name = "EN 1993-1-1-Finnish National Annex"
        list(n).IsService = BinaryResources.GetInt(1) <> 0
        list(n).IsEnabled = BinaryResources.GetInt(0) <> 0
        list(n).Thickness = BinaryResources.GetDouble(251)
        list(n).Width = BinaryResources.GetDouble(9)
        list(n).Height = BinaryResources.GetDouble(9)
        list(n).Strength = BinaryResources.GetDouble(111)
        list(n).Lower = BinaryResources.GetDouble(9)
        list(n).Upper = BinaryResources.GetDouble(102)
        list(n).Tolerance = BinaryResources.GetDouble(50)
        list(n).UsesAlternate = BinaryResources.GetInt(0) <> 0
        list(n).Kind = BinaryResources.GetInt(3)
        list(n).Factor = BinaryResources.GetDouble(SlotSpan)
        list(n).Scale = BinaryResources.GetDouble(234)
        list(n).Weight = BinaryResources.GetDouble(9)
        list(n).Area = BinaryResources.GetDouble(9)
        list(n).IsCheckEnabled = BinaryResources.GetInt(0) <> 0
        list(n).MinValue = BinaryResources.GetDouble(SlotNominal)
        list(n).Yield = Math.Round(BinaryResources.GetDouble(4205), BinaryResources.GetInt(SlotMass))
        list(n).Ultimate = list(n).Yield
        list(n).Weight = BinaryResources.GetDouble(9)
        list(n).Area = BinaryResources.GetDouble(9)

        '-----------------------------------------EN 1993-1-1-Greek National Annex
        n = BinaryResources.GetInt(69)
        list(n).Name = "EN 1993-1-1-Greek National Annex"
        list(n).IsService = BinaryResources.GetInt(1) <> 0
        list(n).IsEnabled = BinaryResources.GetInt(0) <> 0
        list(n).Thickness = BinaryResources.GetDouble(251)
        list(n).Width = BinaryResources.GetDouble(9)
        list(n).Height = BinaryResources.GetDouble(9)
        list(n).Strength = BinaryResources.GetDouble(111)
        list(n).Lower = BinaryResources.GetDouble(9)
        list(n).Upper = BinaryResources.GetDouble(9)
        list(n).Tolerance = BinaryResources.GetDouble(50)
        list(n).UsesAlternate = BinaryResources.GetInt(0) <> 0
        list(n).Kind = BinaryResources.GetInt(0)
        list(n).Factor = BinaryResources.GetDouble(SlotSpan)
        list(n).Scale = BinaryResources.GetDouble(234)
        list(n).Weight = BinaryResources.GetDouble(9)
        list(n).Area = BinaryResources.GetDouble(9)
        list(n).IsCheckEnabled = BinaryResources.GetInt(0) <> 0
        list(n).MinValue = BinaryResources.GetDouble(SlotNominal)
        list(n).Yield = Math.Round(BinaryResources.GetDouble(4205), BinaryResources.GetInt(SlotMass))
        list(n).Ultimate = list(n).Yield
        list(n).Weight = BinaryResources.GetDouble(9)
        list(n).Area = BinaryResources.GetDouble(9)

        '-------------------------------EN 1994
        n = BinaryResources.GetInt(70)
        list(n).Name = "Eurocode 4 (EN 1994)"
        list(n).IsService = BinaryResources.GetInt(1) <> 0
        list(n).IsEnabled = BinaryResources.GetInt(0) <> 0
        list(n).Thickness = BinaryResources.GetDouble(247)
        list(n).Width = BinaryResources.GetDouble(247)
        list(n).Height = BinaryResources.GetDouble(247)
        list(n).Strength = BinaryResources.GetDouble(111)
        list(n).Weight = BinaryResources.GetDouble(51)
        list(n).Area = BinaryResources.GetDouble(230)
        list(n).IsCheckEnabled = BinaryResources.GetInt(1) <> 0
        list(n).MinValue = BinaryResources.GetDouble(SlotNominal)
        list(n).Yield = BinaryResources.GetDouble(247)
        list(n).Ultimate = BinaryResources.GetDouble(155)

        '---------------------------------EUROCODE-NEN Revised
        n = BinaryResources.GetInt(71)
        ' The blocks at keys 71, 76 and 82 use identical field keys (1595 for Thickness, Width and
        ' Height, 4215 for Strength, 9 for Weight and Area) and swap the IsService and IsEnabled
        ' keys; key 82 also sets IsLegacy.
        list(n).Name = "EUROCODE-NEN Revised"
        list(n).IsService = BinaryResources.GetInt(0) <> 0
        list(n).IsEnabled = BinaryResources.GetInt(1) <> 0
        list(n).Thickness = BinaryResources.GetDouble(1595)
        list(n).Width = BinaryResources.GetDouble(1595)
        list(n).Height = BinaryResources.GetDouble(1595)
        list(n).Strength = BinaryResources.GetDouble(4215)
        list(n).Weight = BinaryResources.GetDouble(9)
        list(n).Area = BinaryResources.GetDouble(9)
        list(n).IsCheckEnabled = BinaryResources.GetInt(1) <> 0
        list(n).MinValue = BinaryResources.GetDouble(SlotNominal)
        list(n).Yield = BinaryResources.GetDouble(247)
        list(n).Ultimate = BinaryResources.GetDouble(155)

        '--------------------------------Hong Kong Code CP5-1998
        n = BinaryResources.GetInt(72)
        list(n).Name = "Hong Kong CP5-1998"
        list(n).IsService = BinaryResources.GetInt(1) <> 0
        list(n).IsEnabled = BinaryResources.GetInt(0) <> 0
        list(n).Thickness = BinaryResources.GetDouble(251)
        list(n).Width = BinaryResources.GetDouble(9)
        list(n).Height = BinaryResources.GetDouble(9)
        list(n).Strength = BinaryResources.GetDouble(111)
        list(n).Lower = BinaryResources.GetDouble(9)
        list(n).Upper = BinaryResources.GetDouble(9)
        ' Keys 72 and 73 differ only in Name and in Width and Height, which read key 9 here and
        ' 247 there. Both take UsesAlternate from key 1, so the final loop gives them the key 0
        ' check flag whenever that key-1 value is nonzero.
        list(n).Tolerance = BinaryResources.GetDouble(9)
        list(n).IsCheckEnabled = BinaryResources.GetInt(0) <> 0
        list(n).MinValue = BinaryResources.GetDouble(SlotNominal)
        list(n).UsesAlternate = BinaryResources.GetInt(1) <> 0
        list(n).Kind = BinaryResources.GetInt(1)
        list(n).Factor = BinaryResources.GetDouble(SlotSpan)
        list(n).Scale = BinaryResources.GetDouble(234)
        list(n).Weight = BinaryResources.GetDouble(9)
        list(n).Area = BinaryResources.GetDouble(9)
        list(n).Yield = Math.Round(BinaryResources.GetDouble(4205), BinaryResources.GetInt(SlotMass))
        list(n).Ultimate = list(n).Yield

        '--------------------------------Hellenic Code 1577-1984
        n = BinaryResources.GetInt(73)
        list(n).Name = "Hellenic Code 1577-1984"
        list(n).IsService = BinaryResources.GetInt(1) <> 0
        list(n).IsEnabled = BinaryResources.GetInt(0) <> 0
        list(n).Thickness = BinaryResources.GetDouble(251)
        list(n).Width = BinaryResources.GetDouble(247)
        list(n).Height = BinaryResources.GetDouble(247)
        list(n).Strength = BinaryResources.GetDouble(111)
        list(n).Lower = BinaryResources.GetDouble(9)
        list(n).Upper = BinaryResources.GetDouble(9)
        list(n).Tolerance = BinaryResources.GetDouble(9)
        list(n).IsCheckEnabled = BinaryResources.GetInt(0) <> 0
        list(n).MinValue = BinaryResources.GetDouble(SlotNominal)
        list(n).UsesAlternate = BinaryResources.GetInt(1) <> 0
        list(n).Kind = BinaryResources.GetInt(1)
        list(n).Factor = BinaryResources.GetDouble(SlotSpan)
        list(n).Scale = BinaryResources.GetDouble(234)
        list(n).Weight = BinaryResources.GetDouble(9)
        list(n).Area = BinaryResources.GetDouble(9)
        list(n).Yield = Math.Round(BinaryResources.GetDouble(4205), BinaryResources.GetInt(SlotMass))
        list(n).Ultimate = list(n).Yield

        '--------------------------------ASCE 8-02
        n = BinaryResources.GetInt(74)
        list(n).Name = "ASCE 8-02"
        list(n).IsService = BinaryResources.GetInt(1) <> 0
        list(n).IsEnabled = BinaryResources.GetInt(0) <> 0
        list(n).Thickness = BinaryResources.GetDouble(251)
        list(n).Width = BinaryResources.GetDouble(9)
        list(n).Height = BinaryResources.GetDouble(9)
        list(n).Strength = BinaryResources.GetDouble(111)
        list(n).Lower = BinaryResources.GetDouble(9)
        list(n).Upper = BinaryResources.GetDouble(9)
        list(n).Tolerance = BinaryResources.GetDouble(50)
        list(n).IsCheckEnabled = BinaryResources.GetInt(0) <> 0
        list(n).MinValue = BinaryResources.GetDouble(SlotNominal)
        list(n).UsesAlternate = BinaryResources.GetInt(0) <> 0
        list(n).Kind = BinaryResources.GetInt(1)
        list(n).Factor = BinaryResources.GetDouble(SlotSpan)
        list(n).Scale = BinaryResources.GetDouble(234)
        list(n).Weight = BinaryResources.GetDouble(9)
        list(n).Area = BinaryResources.GetDouble(9)
        ' Unlike the rounded-Yield blocks, this one reads Yield from key 924 without rounding and
        ' takes Ultimate from key 9 rather than copying Yield.
        list(n).Yield = BinaryResources.GetDouble(924)
        list(n).Ultimate = BinaryResources.GetDouble(9)
        list(n).IsFlagged = BinaryResources.GetInt(0) <> 0
        ' A fresh Profile is created before SetCNprofile is called, so the call works on this
        ' record's own instance rather than on whatever the slot held.
        list(n).Profile = New AlphaProfiles.Profile()
        list(n).Profile.SetCNprofile()

        '------------------Eurocode 3 Updated 2017
        n = BinaryResources.GetInt(75)
        list(n).Name = "Eurocode 3 Updated 2017"
        list(n).IsService = BinaryResources.GetInt(1) <> 0
        list(n).IsEnabled = BinaryResources.GetInt(0) <> 0
        list(n).Thickness = BinaryResources.GetDouble(247)
        list(n).Width = BinaryResources.GetDouble(247)
        list(n).Height = BinaryResources.GetDouble(247)
        list(n).Strength = BinaryResources.GetDouble(111)
        list(n).Weight = BinaryResources.GetDouble(51)
        list(n).Area = BinaryResources.GetDouble(230)
        list(n).IsCheckEnabled = BinaryResources.GetInt(1) <> 0
        list(n).MinValue = BinaryResources.GetDouble(SlotNominal)
        list(n).Yield = BinaryResources.GetDouble(247)
        list(n).Ultimate = BinaryResources.GetDouble(155)

        '-----------------------------------------SP16-80 in compatible with Russian Norm 2350-13
        n = BinaryResources.GetInt(76)
        list(n).Name = "SP16-80 in compatible with Russian Norm 2350-13"
        list(n).IsService = BinaryResources.GetInt(0) <> 0
        list(n).IsEnabled = BinaryResources.GetInt(1) <> 0
        list(n).Thickness = BinaryResources.GetDouble(1595)
        list(n).Width = BinaryResources.GetDouble(1595)
        list(n).Height = BinaryResources.GetDouble(1595)
        list(n).Strength = BinaryResources.GetDouble(4215)
        list(n).Weight = BinaryResources.GetDouble(9)
        list(n).Area = BinaryResources.GetDouble(9)
        list(n).IsCheckEnabled = BinaryResources.GetInt(1) <> 0
        list(n).MinValue = BinaryResources.GetDouble(SlotNominal)
        list(n).Yield = BinaryResources.GetDouble(247)
        list(n).Ultimate = BinaryResources.GetDouble(155)

        '---------------------------Ch.Code GB50205-2001 Cfs
        n = BinaryResources.GetInt(43)
        list(n).Name = "Chinese Code GB50205-2001 (Cfs)"
        list(n).IsService = BinaryResources.GetInt(1) <> 0
        list(n).IsEnabled = BinaryResources.GetInt(0) <> 0
        ' Thickness and Yield share key 248, Strength reads key 9, and Weight and Area read keys
        ' 897 and 629, which no other block uses.
        list(n).Thickness = BinaryResources.GetDouble(248)
        list(n).Width = BinaryResources.GetDouble(9)
        list(n).Height = BinaryResources.GetDouble(9)
        list(n).Strength = BinaryResources.GetDouble(9)
        list(n).Weight = BinaryResources.GetDouble(897)
        list(n).Area = BinaryResources.GetDouble(629)
        list(n).IsCheckEnabled = BinaryResources.GetInt(1) <> 0
        list(n).MinValue = BinaryResources.GetDouble(SlotNominal)
        list(n).Yield = BinaryResources.GetDouble(248)
        list(n).Ultimate = BinaryResources.GetDouble(155)

        '-----------------------------------------EN 1993-1-1-2005 Bulgaria
        n = BinaryResources.GetInt(77)
        list(n).Name = "EN 1993-1-1-2005 Bulgaria National Annex"
        list(n).IsService = BinaryResources.GetInt(1) <> 0
        list(n).IsEnabled = BinaryResources.GetInt(0) <> 0
        list(n).Thickness = BinaryResources.GetDouble(251)
        list(n).Width = BinaryResources.GetDouble(9)
        list(n).Height = BinaryResources.GetDouble(9)
        list(n).Strength = BinaryResources.GetDouble(111)
        list(n).Lower = BinaryResources.GetDouble(9)
        list(n).Upper = BinaryResources.GetDouble(9)
        list(n).Tolerance = BinaryResources.GetDouble(51)
        list(n).IsCheckEnabled = BinaryResources.GetInt(0) <> 0
        list(n).MinValue = BinaryResources.GetDouble(SlotNominal)
        ' Key 77 matches key 72 apart from Name and Tolerance, which reads key 51.
        list(n).UsesAlternate = BinaryResources.GetInt(1) <> 0
        list(n).Kind = BinaryResources.GetInt(1)
        list(n).Factor = BinaryResources.GetDouble(SlotSpan)
        list(n).Scale = BinaryResources.GetDouble(234)
        list(n).Weight = BinaryResources.GetDouble(9)
        list(n).Area = BinaryResources.GetDouble(9)
        list(n).Yield = Math.Round(BinaryResources.GetDouble(4205), BinaryResources.GetInt(SlotMass))
        list(n).Ultimate = list(n).Yield

        '---------------------------------------------------EN 1993-1-1 Poland 2007
        n = BinaryResources.GetInt(78)
        list(n).Name = "EN 1993-1-1 Poland 2007"
        list(n).IsService = BinaryResources.GetInt(1) <> 0
        list(n).IsEnabled = BinaryResources.GetInt(0) <> 0
        list(n).Thickness = BinaryResources.GetDouble(247)
        list(n).Width = BinaryResources.GetDouble(247)
        list(n).Height = BinaryResources.GetDouble(247)
        list(n).Strength = BinaryResources.GetDouble(111)
        list(n).Weight = BinaryResources.GetDouble(51)
        list(n).Area = BinaryResources.GetDouble(230)
        list(n).IsCheckEnabled = BinaryResources.GetInt(1) <> 0
        list(n).MinValue = BinaryResources.GetDouble(SlotNominal)
        list(n).Yield = BinaryResources.GetDouble(247)
        list(n).Ultimate = BinaryResources.GetDouble(155)

        '----------------------------ΚΤΙΡΙΟΛΟΓΙΚΗ ΟΔΗΓΙΑ 1977
        n = BinaryResources.GetInt(79)
        list(n).Name = "ΚΤΙΡΙΟΛΟΓΙΚΗ ΟΔΗΓΙΑ 1977"
        list(n).IsService = BinaryResources.GetInt(1) <> 0
        list(n).IsEnabled = BinaryResources.GetInt(0) <> 0
        list(n).Thickness = BinaryResources.GetDouble(9)
        list(n).Width = BinaryResources.GetDouble(9)
        list(n).Height = BinaryResources.GetDouble(9)
        list(n).Strength = BinaryResources.GetDouble(111)
        list(n).Lower = BinaryResources.GetDouble(102)
        list(n).Upper = BinaryResources.GetDouble(51)
        list(n).Tolerance = BinaryResources.GetDouble(51)
        ' This block reads Thickness from key 9 rather than 251, takes Lower 102, Upper 51 and
        ' Tolerance 51, and reads UsesAlternate from key 1.
        list(n).UsesAlternate = BinaryResources.GetInt(1) <> 0
        list(n).Kind = BinaryResources.GetInt(3)
        list(n).Factor = BinaryResources.GetDouble(SlotSpan)
        list(n).Scale = BinaryResources.GetDouble(234)
        list(n).Weight = BinaryResources.GetDouble(9)
        list(n).Area = BinaryResources.GetDouble(9)
        list(n).IsCheckEnabled = BinaryResources.GetInt(0) <> 0
        list(n).MinValue = BinaryResources.GetDouble(SlotNominal)
        list(n).Yield = Math.Round(BinaryResources.GetDouble(4205), BinaryResources.GetInt(SlotMass))
        list(n).Ultimate = list(n).Yield
        list(n).Weight = BinaryResources.GetDouble(9)
        list(n).Area = BinaryResources.GetDouble(9)

        '----------------------------------------CFS-Lightgauge NBE/ENV 1993-1-3-1996
        n = BinaryResources.GetInt(80)
        list(n).Name = "CFS-Lightgauge NBE/ENV 1993-1-3-1996"
        list(n).IsService = BinaryResources.GetInt(0) <> 0
        list(n).IsEnabled = BinaryResources.GetInt(1) <> 0
        list(n).Thickness = BinaryResources.GetDouble(177)
        list(n).Width = BinaryResources.GetDouble(177)
        list(n).Height = BinaryResources.GetDouble(177)
        ' This block shares key 177 for Thickness, Width and Height and the swapped flag keys with
        ' the key 2 block, but Strength reads key 103 and Yield key 247, and no Label is set.
        list(n).Strength = BinaryResources.GetDouble(103)
        list(n).Weight = BinaryResources.GetDouble(9)
        list(n).Area = BinaryResources.GetDouble(9)
        list(n).IsCheckEnabled = BinaryResources.GetInt(1) <> 0
        list(n).MinValue = BinaryResources.GetDouble(SlotNominal)
        list(n).Yield = BinaryResources.GetDouble(247)
        list(n).Ultimate = BinaryResources.GetDouble(155)

        '-----------------------------------------EU 3-1-1:2005 National Annex Cyprus
        n = BinaryResources.GetInt(81)
        list(n).Name = "EU 3-1-1:2005 National Annex Cyprus"
        list(n).IsService = BinaryResources.GetInt(1) <> 0
        list(n).IsEnabled = BinaryResources.GetInt(0) <> 0
        list(n).Thickness = BinaryResources.GetDouble(247)
        list(n).Width = BinaryResources.GetDouble(247)
        list(n).Height = BinaryResources.GetDouble(247)
        list(n).Strength = BinaryResources.GetDouble(111)
        list(n).Weight = BinaryResources.GetDouble(51)
        list(n).Area = BinaryResources.GetDouble(230)
        list(n).IsCheckEnabled = BinaryResources.GetInt(1) <> 0
        list(n).MinValue = BinaryResources.GetDouble(SlotNominal)
        list(n).Yield = BinaryResources.GetDouble(247)
        list(n).Ultimate = BinaryResources.GetDouble(155)

        '-----------------------------------------------SP16-80 in compatible with Russian Norm 2350-13 Lightgauge
        n = BinaryResources.GetInt(82)
        list(n).Name = "SP16-80 in compatible with Russian Norm 2350-13 Lightgauge"
        list(n).IsService = BinaryResources.GetInt(0) <> 0
        list(n).IsEnabled = BinaryResources.GetInt(1) <> 0
        list(n).Thickness = BinaryResources.GetDouble(1595)
        list(n).Width = BinaryResources.GetDouble(1595)
        list(n).Height = BinaryResources.GetDouble(1595)
        list(n).Strength = BinaryResources.GetDouble(4215)
        list(n).Weight = BinaryResources.GetDouble(9)
        list(n).Area = BinaryResources.GetDouble(9)
        list(n).IsCheckEnabled = BinaryResources.GetInt(1) <> 0
        list(n).MinValue = BinaryResources.GetDouble(SlotNominal)
        list(n).Yield = BinaryResources.GetDouble(247)
        list(n).Ultimate = BinaryResources.GetDouble(155)
        ' Only this block sets IsLegacy.
        list(n).IsLegacy = BinaryResources.GetInt(0) <> 0

        ' This loop must run after every block because it reads UsesAlternate. For each slot from
        ' GetInt(1) to n in steps of GetInt(0), it stores the slot number in Index and sets
        ' IsCheckEnabled from key 0 when UsesAlternate is True and from key 1 otherwise; MinValue
        ' gets SlotNominal either way. Slots below GetInt(1) or between steps keep their block
        ' values and get no Index, while in-range slots that no block filled still get an Index
        ' and, with UsesAlternate False, the key 1 flag.
        For j As Integer = BinaryResources.GetInt(1) To n Step BinaryResources.GetInt(0)
            list(j).Index = j
            If list(j).UsesAlternate Then
                list(j).IsCheckEnabled = BinaryResources.GetInt(0) <> 0
                list(j).MinValue = BinaryResources.GetDouble(SlotNominal)
            Else
                list(j).IsCheckEnabled = BinaryResources.GetInt(1) <> 0
                list(j).MinValue = BinaryResources.GetDouble(SlotNominal)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Returns the flag and, through ByRef Country, a country name for the code index. Indexes 0 to
    ''' 4 name a country and return True; 5 and 7 to 12 name a country and return False; 6 returns
    ''' False and leaves Country as the caller passed it; any other index leaves Country alone and
    ''' returns True. For example, 8 gives "Romania" and False. codeIndex is ByRef but is not
    ''' changed.
    ''' </summary>
    Public Function UseSteelWorld(ByRef codeIndex As Integer, ByRef Country As String) As Boolean
        Dim UseSteelWorldFlag As Boolean = True
        Select Case codeIndex
            Case Is = 0 : Country = "Russia" : UseSteelWorldFlag = True
            Case Is = 1 : Country = "Canada"
            Case Is = 2 : Country = "Greece"
            Case Is = 3 : Country = "Czech Republic"
            Case Is = 4 : Country = "Sweden and Finland"
            Case Is = 5 : Country = "China" : UseSteelWorldFlag = False
            Case Is = 6 : UseSteelWorldFlag = False
            Case Is = 7 : Country = "Italy" : UseSteelWorldFlag = False
            Case Is = 8 : Country = "Romania" : UseSteelWorldFlag = False
            Case Is = 9 : Country = "China" : UseSteelWorldFlag = False
            Case Is = 10 : Country = "United Kingdom" : UseSteelWorldFlag = False
            Case Is = 11 : Country = "China" : UseSteelWorldFlag = False
            Case Is = 12 : Country = "China" : UseSteelWorldFlag = False
        End Select
        Return UseSteelWorldFlag
    End Function
    ''' <summary>
    ''' Raises each element's slenderness limit to the record's MinValue when the record's check is
    ''' on, and replaces Fy and Fu entries that equal one table value with another. The loop runs
    ''' from GetInt(1) up to the upper bound of Slenderness_Limit's dimension GetInt(1), so Fy, Fu
    ''' and ElementSelectionMessage need entries at every such index.
    ''' </summary>
    Public Sub CheckMinSteelCodeBeta(ByRef SteelCode As SteelCode, ByRef Fy() As Double, ByRef Fu() As Double, ByRef Slenderness_Limit() As Double, ByRef ElementSelectionMessage() As String)
        ' Any exception, such as one from an array shorter than Slenderness_Limit, ends the pass
        ' silently with the earlier elements already changed.
        Try
            ' A record whose check is off returns at once, and so does a record still at its
            ' defaults, whose IsCheckEnabled is False.
            If SteelCode.IsCheckEnabled = False Then Exit Sub
            For j As Integer = BinaryResources.GetInt(1) To Slenderness_Limit.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                ' A limit below MinValue is raised to it, and the element's message gets a line
                ' saying so. With a limit of 50 and MinValue 80, the limit becomes 80 and " The
                ' Slenderness Limit of Element is changed to 80" plus CrLf is appended, where a
                ' Nothing message counts as empty. A limit equal to or above MinValue stays as it
                ' is.
                If Slenderness_Limit(j) < SteelCode.MinValue Then ElementSelectionMessage(j) = ElementSelectionMessage(j) & " The Slenderness Limit of Element is changed to " & SteelCode.MinValue & vbCrLf : Slenderness_Limit(j) = SteelCode.MinValue
                ' Uses exact equality on doubles: only an Fy equal to GetDouble(8) is replaced by
                ' GetDouble(249), and Fu is tested the same way, independently.
                If Fy(j) = BinaryResources.GetDouble(8) Then Fy(j) = BinaryResources.GetDouble(249)
                If Fu(j) = BinaryResources.GetDouble(8) Then Fu(j) = BinaryResources.GetDouble(249)
            Next j
        Catch ex As Exception
        End Try
    End Sub

    ' Steel design codes by their index in CodeRecords, as the options screen picks them.
    ' No file gives the numbers: the members are numbered in the order FRM_Main lists them.
    Public Enum Steel_Code
        ''' <summary>
        ''' No values are given, so the members take 0 to 8 in order: EUROCODE is 0, Taiwan_2013 is
        ''' 2 and Indonesian_2016 is 8. Inserting, removing or reordering a member shifts the value
        ''' of every later one.
        ''' </summary>
        EUROCODE
        AASHTO_LRFD_2017
        Taiwan_2013
        AISC_15th_360_10
        AS4100_1998_R2016
        CAN_CSA_S16_19_R2023
        CHINA_2003
        Indian_2009
        Indonesian_2016
    End Enum
End Module
