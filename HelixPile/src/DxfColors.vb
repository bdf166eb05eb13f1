''' <summary>
''' Maps colors to integer slots of a fixed color table and back. getClosestDXFcolorByRGB fills a
''' local array with opaque colors, then returns the slot whose red, green and blue lie nearest the
''' given color by the sum of absolute channel differences. getDXFcolor fills its own copy of that
''' table and returns the color stored at a given slot. Every slot index, array length, channel
''' value and loop bound is read through BinaryResources.GetInt, so the table's contents live in
''' that resource rather than in these literals. The two functions share no state: each builds its
''' array from scratch on every call, and they agree about a slot only as far as their two lists of
''' assignments match.
''' </summary>
Module DxfColors

    ''' <summary>
    ''' Takes any Color and returns an Integer slot of the table built inside it; the alpha of the
    ''' argument is never read. The result is either the starting value of selIn or a loop index
    ''' whose entry scored below every earlier candidate. Building the table and searching it happen
    ''' in the same call, so every lookup repeats all 256 assignments and their GetInt calls before
    ''' a single comparison is made.
    ''' </summary>
    Friend Function getClosestDXFcolorByRGB(rgbColor As Color) As Integer
        ' VB array bounds are inclusive, so 0 To GetInt(1084) - 1 gives exactly GetInt(1084)
        ' elements. Every slot index used below must fall in 0 to GetInt(1084) - 1; one that does
        ' not throws IndexOutOfRangeException on its own assignment, and the function returns
        ' nothing. Color is a structure, so a slot that no assignment reaches keeps the default
        ' Color, whose A, R, G and B are all 0.
        Dim c(0 To BinaryResources.GetInt(1084) - 1) As Color

        ' The 256 rows from here each pass three GetInt results to the three-argument
        ' Color.FromArgb(red, green, blue), which gives an opaque color and throws
        ' ArgumentException if any of the three lies outside 0 to 255. A row's slot argument has
        ' nothing to do with its place in the list, so to find the row that fills a given slot,
        ' match its GetInt argument rather than counting lines. If two rows ever write the same
        ' slot, the later row wins. The trailing labels are not read by any code.
        c(BinaryResources.GetInt(1)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1)) 'ZAD
        ' This row and the ones down to the row writing slot GetInt(18) build their channels only
        ' from GetInt(1) and GetInt(444). Together with the row above, they cover each of the
        ' eight ways to place those two arguments across red, green and blue exactly once, from
        ' all GetInt(1) to all GetInt(444).
        c(BinaryResources.GetInt(0)) = Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(1), BinaryResources.GetInt(1)) 'Raudona
        c(BinaryResources.GetInt(3)) = Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(444), BinaryResources.GetInt(1)) 'Geltona
        c(BinaryResources.GetInt(2)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(444), BinaryResources.GetInt(1)) 'Žalia
        c(BinaryResources.GetInt(15)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(444), BinaryResources.GetInt(444)) ' žydra
        c(BinaryResources.GetInt(16)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(444)) ' Melynas
        c(BinaryResources.GetInt(17)) = Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(1), BinaryResources.GetInt(444)) ' violetine
        c(BinaryResources.GetInt(18)) = Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(444), BinaryResources.GetInt(444)) ' balta
        ' This row, the next one and the six rows at the end of the table repeat one GetInt
        ' argument for all three channels, so red, green and blue are equal within each of them.
        ' Those are the only rows where that holds apart from the two extremes of the mixes above.
        c(BinaryResources.GetInt(19)) = Color.FromArgb(BinaryResources.GetInt(334), BinaryResources.GetInt(334), BinaryResources.GetInt(334)) ' pilka
        c(BinaryResources.GetInt(20)) = Color.FromArgb(BinaryResources.GetInt(882), BinaryResources.GetInt(882), BinaryResources.GetInt(882)) ' balkšva
        ' From here to the row writing slot GetInt(1199), the table runs in 24 groups of ten rows
        ' built from a small set of GetInt arguments. In every group one channel, or two channels
        ' together, takes the sequence 444, 444, 441, 441, 893, 893, 403, 403, 405, 405 (the
        ' 444-led sequence). One channel alternates between GetInt(1) and 427, 829, 389, 312, 304
        ' (the alternating values). In this red-only group, red carries the 444-led sequence and
        ' green and blue share the alternating values, so each pair of rows shares its red
        ' argument.
        c(BinaryResources.GetInt(21)) = Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(1), BinaryResources.GetInt(1)) ' raudona
        c(BinaryResources.GetInt(22)) = Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(427), BinaryResources.GetInt(427)) ' raudona
        c(BinaryResources.GetInt(23)) = Color.FromArgb(BinaryResources.GetInt(441), BinaryResources.GetInt(1), BinaryResources.GetInt(1)) ' raudona'
        c(BinaryResources.GetInt(24)) = Color.FromArgb(BinaryResources.GetInt(441), BinaryResources.GetInt(829), BinaryResources.GetInt(829)) ' raudona'
        c(BinaryResources.GetInt(25)) = Color.FromArgb(BinaryResources.GetInt(893), BinaryResources.GetInt(1), BinaryResources.GetInt(1)) ' raudona'
        c(BinaryResources.GetInt(26)) = Color.FromArgb(BinaryResources.GetInt(893), BinaryResources.GetInt(389), BinaryResources.GetInt(389)) ' raudona'
        c(BinaryResources.GetInt(27)) = Color.FromArgb(BinaryResources.GetInt(403), BinaryResources.GetInt(1), BinaryResources.GetInt(1)) ' raudona'
        c(BinaryResources.GetInt(28)) = Color.FromArgb(BinaryResources.GetInt(403), BinaryResources.GetInt(312), BinaryResources.GetInt(312)) ' raudona'
        c(BinaryResources.GetInt(14)) = Color.FromArgb(BinaryResources.GetInt(405), BinaryResources.GetInt(1), BinaryResources.GetInt(1)) ' raudona'
        c(BinaryResources.GetInt(66)) = Color.FromArgb(BinaryResources.GetInt(405), BinaryResources.GetInt(304), BinaryResources.GetInt(304)) ' raudona'
        ' Groups that lie between two one-channel or two-channel groups move a third channel
        ' through one of three ten-step sequences. These are the 286-led sequence 286, 1361, 173,
        ' 433, 43, 843, 71, 1086, 66, 294, the 424-led sequence 424, 811, 1088, 447, 291, 897,
        ' 306, 389, 257, 321, and the 1361-led sequence 1361, 315, 433, 434, 843, 371, 1086, 1087,
        ' 294, 285. Here green takes the 286-led sequence, red keeps the 444-led sequence and blue
        ' alternates.
        c(BinaryResources.GetInt(42)) = Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(286), BinaryResources.GetInt(1)) ' oranž.
        c(BinaryResources.GetInt(67)) = Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(1361), BinaryResources.GetInt(427)) ' oranž.
        c(BinaryResources.GetInt(68)) = Color.FromArgb(BinaryResources.GetInt(441), BinaryResources.GetInt(173), BinaryResources.GetInt(1)) ' oranž.
        c(BinaryResources.GetInt(69)) = Color.FromArgb(BinaryResources.GetInt(441), BinaryResources.GetInt(433), BinaryResources.GetInt(829)) ' oranž.
        c(BinaryResources.GetInt(70)) = Color.FromArgb(BinaryResources.GetInt(893), BinaryResources.GetInt(43), BinaryResources.GetInt(1)) ' oranž.
        c(BinaryResources.GetInt(71)) = Color.FromArgb(BinaryResources.GetInt(893), BinaryResources.GetInt(843), BinaryResources.GetInt(389)) ' oranž.
        c(BinaryResources.GetInt(72)) = Color.FromArgb(BinaryResources.GetInt(403), BinaryResources.GetInt(71), BinaryResources.GetInt(1)) ' oranž.
        c(BinaryResources.GetInt(73)) = Color.FromArgb(BinaryResources.GetInt(403), BinaryResources.GetInt(1086), BinaryResources.GetInt(312)) ' oranž.
        c(BinaryResources.GetInt(74)) = Color.FromArgb(BinaryResources.GetInt(405), BinaryResources.GetInt(66), BinaryResources.GetInt(1)) ' oranž.
        c(BinaryResources.GetInt(75)) = Color.FromArgb(BinaryResources.GetInt(405), BinaryResources.GetInt(294), BinaryResources.GetInt(304)) ' oranž.
        ' Same layout as the group above, but green now takes the 424-led sequence while red and
        ' blue keep their arguments row for row. Between the red-only group and the red-and-green
        ' group, green steps through the 286-led, 424-led and 1361-led sequences in that order.
        c(BinaryResources.GetInt(76)) = Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(424), BinaryResources.GetInt(1)) ' ruda/tamsiai gelsva
        c(BinaryResources.GetInt(43)) = Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(811), BinaryResources.GetInt(427)) ' ruda/tamsiai gelsva
        c(BinaryResources.GetInt(77)) = Color.FromArgb(BinaryResources.GetInt(441), BinaryResources.GetInt(1088), BinaryResources.GetInt(1)) ' ruda/tamsiai gelsva
        c(BinaryResources.GetInt(78)) = Color.FromArgb(BinaryResources.GetInt(441), BinaryResources.GetInt(447), BinaryResources.GetInt(829)) ' ruda/tamsiai gelsva
        c(BinaryResources.GetInt(79)) = Color.FromArgb(BinaryResources.GetInt(893), BinaryResources.GetInt(291), BinaryResources.GetInt(1)) ' ruda/tamsiai gelsva
        c(BinaryResources.GetInt(80)) = Color.FromArgb(BinaryResources.GetInt(893), BinaryResources.GetInt(897), BinaryResources.GetInt(389)) ' ruda/tamsiai gelsva
        c(BinaryResources.GetInt(81)) = Color.FromArgb(BinaryResources.GetInt(403), BinaryResources.GetInt(306), BinaryResources.GetInt(1)) ' ruda/tamsiai gelsva
        c(BinaryResources.GetInt(82)) = Color.FromArgb(BinaryResources.GetInt(403), BinaryResources.GetInt(389), BinaryResources.GetInt(312)) ' ruda/tamsiai gelsva
        c(BinaryResources.GetInt(256)) = Color.FromArgb(BinaryResources.GetInt(405), BinaryResources.GetInt(257), BinaryResources.GetInt(1)) ' ruda/tamsiai gelsva
        c(BinaryResources.GetInt(257)) = Color.FromArgb(BinaryResources.GetInt(405), BinaryResources.GetInt(321), BinaryResources.GetInt(304)) ' ruda/tamsiai gelsva
        ' Green takes the 1361-led sequence, the third step. In the next group green switches to
        ' the same 444-led sequence as red, which completes the passage from the red-only group to
        ' the red-and-green group.
        c(BinaryResources.GetInt(37)) = Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(1361), BinaryResources.GetInt(1)) ' ruda/rausva
        c(BinaryResources.GetInt(39)) = Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(315), BinaryResources.GetInt(427)) ' ruda/rausva
        c(BinaryResources.GetInt(172)) = Color.FromArgb(BinaryResources.GetInt(441), BinaryResources.GetInt(433), BinaryResources.GetInt(1)) ' ruda/rausva
        c(BinaryResources.GetInt(258)) = Color.FromArgb(BinaryResources.GetInt(441), BinaryResources.GetInt(434), BinaryResources.GetInt(829)) ' ruda/rausva
        c(BinaryResources.GetInt(259)) = Color.FromArgb(BinaryResources.GetInt(893), BinaryResources.GetInt(843), BinaryResources.GetInt(1)) ' ruda/rausva
        c(BinaryResources.GetInt(260)) = Color.FromArgb(BinaryResources.GetInt(893), BinaryResources.GetInt(371), BinaryResources.GetInt(389)) ' ruda/rausva
        c(BinaryResources.GetInt(173)) = Color.FromArgb(BinaryResources.GetInt(403), BinaryResources.GetInt(1086), BinaryResources.GetInt(1)) ' ruda/rausva
        c(BinaryResources.GetInt(261)) = Color.FromArgb(BinaryResources.GetInt(403), BinaryResources.GetInt(1087), BinaryResources.GetInt(312)) ' ruda/rausva
        c(BinaryResources.GetInt(174)) = Color.FromArgb(BinaryResources.GetInt(405), BinaryResources.GetInt(294), BinaryResources.GetInt(1)) ' ruda/rausva
        c(BinaryResources.GetInt(262)) = Color.FromArgb(BinaryResources.GetInt(405), BinaryResources.GetInt(285), BinaryResources.GetInt(304)) ' ruda/rausva
        ' Red and green share the 444-led sequence row for row and blue alternates. It is the
        ' second of six groups in which one or two channels carry the 444-led sequence, in the
        ' order red, red and green, green, green and blue, blue, red and blue. The three-group
        ' bridges lie between them.
        c(BinaryResources.GetInt(54)) = Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(444), BinaryResources.GetInt(1)) ' zeltona
        c(BinaryResources.GetInt(263)) = Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(444), BinaryResources.GetInt(427)) ' zeltona
        c(BinaryResources.GetInt(306)) = Color.FromArgb(BinaryResources.GetInt(441), BinaryResources.GetInt(441), BinaryResources.GetInt(1)) ' zeltona
        c(BinaryResources.GetInt(304)) = Color.FromArgb(BinaryResources.GetInt(441), BinaryResources.GetInt(441), BinaryResources.GetInt(829)) ' zeltona/olyvine
        c(BinaryResources.GetInt(301)) = Color.FromArgb(BinaryResources.GetInt(893), BinaryResources.GetInt(893), BinaryResources.GetInt(1)) ' zeltona/olyvine
        c(BinaryResources.GetInt(293)) = Color.FromArgb(BinaryResources.GetInt(893), BinaryResources.GetInt(893), BinaryResources.GetInt(389)) ' zeltona/olyvine
        c(BinaryResources.GetInt(390)) = Color.FromArgb(BinaryResources.GetInt(403), BinaryResources.GetInt(403), BinaryResources.GetInt(1)) ' zeltona/olyvine
        c(BinaryResources.GetInt(298)) = Color.FromArgb(BinaryResources.GetInt(403), BinaryResources.GetInt(403), BinaryResources.GetInt(312)) ' zeltona/olyvine
        c(BinaryResources.GetInt(296)) = Color.FromArgb(BinaryResources.GetInt(405), BinaryResources.GetInt(405), BinaryResources.GetInt(1)) ' zeltona/olyvine
        c(BinaryResources.GetInt(294)) = Color.FromArgb(BinaryResources.GetInt(405), BinaryResources.GetInt(405), BinaryResources.GetInt(304)) ' zeltona/olyvine
        ' The three groups from here mirror the three before the red-and-green group with red and
        ' green swapped. Green holds the 444-led sequence while red steps through the 1361-led,
        ' 424-led and 286-led sequences, the reverse of the earlier order. Each row here equals
        ' the matching row of the group that starts at slot GetInt(37) with its red and green
        ' arguments exchanged.
        c(BinaryResources.GetInt(290)) = Color.FromArgb(BinaryResources.GetInt(1361), BinaryResources.GetInt(444), BinaryResources.GetInt(1)) ' žaluma/geltona
        c(BinaryResources.GetInt(342)) = Color.FromArgb(BinaryResources.GetInt(315), BinaryResources.GetInt(444), BinaryResources.GetInt(427)) ' žaluma/geltona
        c(BinaryResources.GetInt(288)) = Color.FromArgb(BinaryResources.GetInt(433), BinaryResources.GetInt(441), BinaryResources.GetInt(1)) ' žaluma/geltona
        c(BinaryResources.GetInt(286)) = Color.FromArgb(BinaryResources.GetInt(434), BinaryResources.GetInt(441), BinaryResources.GetInt(829)) ' žaluma/geltona
        c(BinaryResources.GetInt(291)) = Color.FromArgb(BinaryResources.GetInt(843), BinaryResources.GetInt(893), BinaryResources.GetInt(1)) ' žaluma/geltona
        c(BinaryResources.GetInt(334)) = Color.FromArgb(BinaryResources.GetInt(371), BinaryResources.GetInt(893), BinaryResources.GetInt(389)) ' žaluma/geltona
        c(BinaryResources.GetInt(321)) = Color.FromArgb(BinaryResources.GetInt(1086), BinaryResources.GetInt(403), BinaryResources.GetInt(1)) ' žaluma/geltona
        c(BinaryResources.GetInt(292)) = Color.FromArgb(BinaryResources.GetInt(1087), BinaryResources.GetInt(403), BinaryResources.GetInt(312)) ' žaluma/geltona
        c(BinaryResources.GetInt(332)) = Color.FromArgb(BinaryResources.GetInt(294), BinaryResources.GetInt(405), BinaryResources.GetInt(1)) ' žaluma/geltona
        c(BinaryResources.GetInt(312)) = Color.FromArgb(BinaryResources.GetInt(285), BinaryResources.GetInt(405), BinaryResources.GetInt(304)) ' žaluma/geltona
        ' Red takes the 424-led sequence; green and blue keep the arguments of the group above row
        ' for row, so only the red column differs between these two groups.
        c(BinaryResources.GetInt(295)) = Color.FromArgb(BinaryResources.GetInt(424), BinaryResources.GetInt(444), BinaryResources.GetInt(1)) ' žalia zaliai gelsva
        c(BinaryResources.GetInt(333)) = Color.FromArgb(BinaryResources.GetInt(811), BinaryResources.GetInt(444), BinaryResources.GetInt(427)) ' žalia zaliai gelsva
        c(BinaryResources.GetInt(331)) = Color.FromArgb(BinaryResources.GetInt(1088), BinaryResources.GetInt(441), BinaryResources.GetInt(1)) ' žalia zaliai gelsva
        c(BinaryResources.GetInt(285)) = Color.FromArgb(BinaryResources.GetInt(447), BinaryResources.GetInt(441), BinaryResources.GetInt(829)) ' žalia zaliai gelsva
        c(BinaryResources.GetInt(363)) = Color.FromArgb(BinaryResources.GetInt(291), BinaryResources.GetInt(893), BinaryResources.GetInt(1)) ' žalia zaliai gelsva
        c(BinaryResources.GetInt(379)) = Color.FromArgb(BinaryResources.GetInt(897), BinaryResources.GetInt(893), BinaryResources.GetInt(389)) ' žalia zaliai gelsva
        c(BinaryResources.GetInt(376)) = Color.FromArgb(BinaryResources.GetInt(306), BinaryResources.GetInt(403), BinaryResources.GetInt(1)) ' žalia zaliai gelsva
        c(BinaryResources.GetInt(396)) = Color.FromArgb(BinaryResources.GetInt(389), BinaryResources.GetInt(403), BinaryResources.GetInt(312)) ' žalia zaliai gelsva
        c(BinaryResources.GetInt(1086)) = Color.FromArgb(BinaryResources.GetInt(257), BinaryResources.GetInt(405), BinaryResources.GetInt(1)) ' žalia zaliai gelsva
        c(BinaryResources.GetInt(405)) = Color.FromArgb(BinaryResources.GetInt(321), BinaryResources.GetInt(405), BinaryResources.GetInt(304)) ' žalia zaliai gelsva
        ' Red takes the 286-led sequence. It is the last step before the green-only group, where
        ' red falls back to the alternating values.
        c(BinaryResources.GetInt(364)) = Color.FromArgb(BinaryResources.GetInt(286), BinaryResources.GetInt(444), BinaryResources.GetInt(1)) ' žalia akvamarino
        c(BinaryResources.GetInt(297)) = Color.FromArgb(BinaryResources.GetInt(1361), BinaryResources.GetInt(444), BinaryResources.GetInt(427)) ' žalia akvamarino
        c(BinaryResources.GetInt(458)) = Color.FromArgb(BinaryResources.GetInt(173), BinaryResources.GetInt(441), BinaryResources.GetInt(1)) ' žalia akvamarino
        c(BinaryResources.GetInt(344)) = Color.FromArgb(BinaryResources.GetInt(433), BinaryResources.GetInt(441), BinaryResources.GetInt(829)) ' žalia akvamarino
        c(BinaryResources.GetInt(410)) = Color.FromArgb(BinaryResources.GetInt(43), BinaryResources.GetInt(893), BinaryResources.GetInt(1)) ' žalia akvamarino
        c(BinaryResources.GetInt(350)) = Color.FromArgb(BinaryResources.GetInt(843), BinaryResources.GetInt(893), BinaryResources.GetInt(389)) ' žalia akvamarino
        c(BinaryResources.GetInt(389)) = Color.FromArgb(BinaryResources.GetInt(71), BinaryResources.GetInt(403), BinaryResources.GetInt(1)) ' žalia akvamarino
        c(BinaryResources.GetInt(359)) = Color.FromArgb(BinaryResources.GetInt(1086), BinaryResources.GetInt(403), BinaryResources.GetInt(312)) ' žalia akvamarino
        c(BinaryResources.GetInt(305)) = Color.FromArgb(BinaryResources.GetInt(66), BinaryResources.GetInt(405), BinaryResources.GetInt(1)) ' žalia akvamarino
        c(BinaryResources.GetInt(830)) = Color.FromArgb(BinaryResources.GetInt(294), BinaryResources.GetInt(405), BinaryResources.GetInt(304)) ' žalia akvamarino
        ' Green alone carries the 444-led sequence, and red and blue share the alternating values.
        ' The odd rows therefore have GetInt(1) in both of those channels and the even rows a
        ' repeated alternating argument, the green counterpart of the red-only group.
        c(BinaryResources.GetInt(362)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(444), BinaryResources.GetInt(1)) ' žalia zaliai melyna
        c(BinaryResources.GetInt(448)) = Color.FromArgb(BinaryResources.GetInt(427), BinaryResources.GetInt(444), BinaryResources.GetInt(427)) ' žalia zaliai melyna
        c(BinaryResources.GetInt(786)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(441), BinaryResources.GetInt(1)) ' žalia zaliai melyna
        c(BinaryResources.GetInt(1089)) = Color.FromArgb(BinaryResources.GetInt(829), BinaryResources.GetInt(441), BinaryResources.GetInt(829)) ' žalia zaliai melyna
        c(BinaryResources.GetInt(1088)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(893), BinaryResources.GetInt(1)) ' žalia zaliai melyna
        c(BinaryResources.GetInt(1087)) = Color.FromArgb(BinaryResources.GetInt(389), BinaryResources.GetInt(893), BinaryResources.GetInt(389)) 'žalia zaliai melyna
        c(BinaryResources.GetInt(843)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(403), BinaryResources.GetInt(1)) 'žalia zaliai melyna
        c(BinaryResources.GetInt(374)) = Color.FromArgb(BinaryResources.GetInt(312), BinaryResources.GetInt(403), BinaryResources.GetInt(312)) 'žalia zaliai melyna
        c(BinaryResources.GetInt(461)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(405), BinaryResources.GetInt(1)) 'žalia zaliai melyna
        c(BinaryResources.GetInt(33)) = Color.FromArgb(BinaryResources.GetInt(304), BinaryResources.GetInt(405), BinaryResources.GetInt(304)) 'žalia zaliai melyna
        ' On the way from the green-only group to the green-and-blue group, blue takes the 286-led
        ' sequence here, then the 424-led and 1361-led sequences in the next two groups. Green
        ' stays on the 444-led sequence and red alternates throughout.
        c(BinaryResources.GetInt(45)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(444), BinaryResources.GetInt(286)) 'žalsva zaliai melyna
        c(BinaryResources.GetInt(874)) = Color.FromArgb(BinaryResources.GetInt(427), BinaryResources.GetInt(444), BinaryResources.GetInt(1361)) 'žalsva zaliai melyna
        c(BinaryResources.GetInt(310)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(441), BinaryResources.GetInt(173)) 'žalsva zaliai melyna
        c(BinaryResources.GetInt(871)) = Color.FromArgb(BinaryResources.GetInt(829), BinaryResources.GetInt(441), BinaryResources.GetInt(433)) 'žalsva zaliai melyna
        c(BinaryResources.GetInt(403)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(893), BinaryResources.GetInt(43)) 'žalsva zaliai melyna
        c(BinaryResources.GetInt(1082)) = Color.FromArgb(BinaryResources.GetInt(389), BinaryResources.GetInt(893), BinaryResources.GetInt(843)) 'žalsva zaliai melyna
        c(BinaryResources.GetInt(892)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(403), BinaryResources.GetInt(71)) 'žalsva zaliai melyna
        c(BinaryResources.GetInt(897)) = Color.FromArgb(BinaryResources.GetInt(312), BinaryResources.GetInt(403), BinaryResources.GetInt(1086)) 'žalsva zaliai melyna
        c(BinaryResources.GetInt(908)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(405), BinaryResources.GetInt(66)) 'žalsva zaliai melyna
        c(BinaryResources.GetInt(289)) = Color.FromArgb(BinaryResources.GetInt(304), BinaryResources.GetInt(405), BinaryResources.GetInt(294)) 'žalsva zaliai melyna
        ' Blue takes the 424-led sequence; red and green repeat the previous group's arguments row
        ' for row.
        c(BinaryResources.GetInt(35)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(444), BinaryResources.GetInt(424)) 'žalsva aqua"
        c(BinaryResources.GetInt(1099)) = Color.FromArgb(BinaryResources.GetInt(427), BinaryResources.GetInt(444), BinaryResources.GetInt(811)) 'žalsva aqua"
        c(BinaryResources.GetInt(34)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(441), BinaryResources.GetInt(1088)) 'žalsva aqua"
        c(BinaryResources.GetInt(36)) = Color.FromArgb(BinaryResources.GetInt(829), BinaryResources.GetInt(441), BinaryResources.GetInt(447)) 'žalsva aqua"
        c(BinaryResources.GetInt(360)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(893), BinaryResources.GetInt(291)) 'žalsva aqua"
        c(BinaryResources.GetInt(415)) = Color.FromArgb(BinaryResources.GetInt(389), BinaryResources.GetInt(893), BinaryResources.GetInt(897)) 'žalsva aqua"
        c(BinaryResources.GetInt(309)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(403), BinaryResources.GetInt(306)) 'žalsva aqua"
        c(BinaryResources.GetInt(313)) = Color.FromArgb(BinaryResources.GetInt(312), BinaryResources.GetInt(403), BinaryResources.GetInt(389)) 'žalsva aqua"
        c(BinaryResources.GetInt(371)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(405), BinaryResources.GetInt(257)) 'žalsva aqua"
        c(BinaryResources.GetInt(375)) = Color.FromArgb(BinaryResources.GetInt(304), BinaryResources.GetInt(405), BinaryResources.GetInt(321)) 'žalsva aqua"
        ' Blue takes the 1361-led sequence. In the next group blue joins green on the 444-led
        ' sequence.
        c(BinaryResources.GetInt(38)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(444), BinaryResources.GetInt(1361)) 'mėlyna žalsva
        c(BinaryResources.GetInt(287)) = Color.FromArgb(BinaryResources.GetInt(427), BinaryResources.GetInt(444), BinaryResources.GetInt(315)) 'mėlyna žalsva
        c(BinaryResources.GetInt(1102)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(441), BinaryResources.GetInt(433)) 'mėlyna žalsva
        c(BinaryResources.GetInt(468)) = Color.FromArgb(BinaryResources.GetInt(829), BinaryResources.GetInt(441), BinaryResources.GetInt(434)) 'mėlyna žalsva
        c(BinaryResources.GetInt(586)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(893), BinaryResources.GetInt(843)) 'mėlyna žalsva
        c(BinaryResources.GetInt(377)) = Color.FromArgb(BinaryResources.GetInt(389), BinaryResources.GetInt(893), BinaryResources.GetInt(371)) 'mėlyna žalsva
        c(BinaryResources.GetInt(829)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(403), BinaryResources.GetInt(1086)) 'mėlyna žalsva
        c(BinaryResources.GetInt(424)) = Color.FromArgb(BinaryResources.GetInt(312), BinaryResources.GetInt(403), BinaryResources.GetInt(1087)) 'mėlyna žalsva
        c(BinaryResources.GetInt(882)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(405), BinaryResources.GetInt(294)) 'mėlyna žalsva
        c(BinaryResources.GetInt(893)) = Color.FromArgb(BinaryResources.GetInt(304), BinaryResources.GetInt(405), BinaryResources.GetInt(285)) 'mėlyna žalsva
        ' Green and blue share the 444-led sequence and red alternates. It is the green-and-blue
        ' member of the six groups where one or two channels carry the 444-led sequence.
        c(BinaryResources.GetInt(1083)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(444), BinaryResources.GetInt(444)) 'mėlyna
        c(BinaryResources.GetInt(446)) = Color.FromArgb(BinaryResources.GetInt(427), BinaryResources.GetInt(444), BinaryResources.GetInt(444)) 'mėlyna
        c(BinaryResources.GetInt(1582)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(441), BinaryResources.GetInt(441)) 'mėlyna
        c(BinaryResources.GetInt(900)) = Color.FromArgb(BinaryResources.GetInt(829), BinaryResources.GetInt(441), BinaryResources.GetInt(441)) 'mėlyna
        c(BinaryResources.GetInt(1516)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(893), BinaryResources.GetInt(893)) 'mėlyna
        c(BinaryResources.GetInt(1517)) = Color.FromArgb(BinaryResources.GetInt(389), BinaryResources.GetInt(893), BinaryResources.GetInt(893)) 'mėlyna
        c(BinaryResources.GetInt(32)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(403), BinaryResources.GetInt(403)) 'mėlyna
        c(BinaryResources.GetInt(30)) = Color.FromArgb(BinaryResources.GetInt(312), BinaryResources.GetInt(403), BinaryResources.GetInt(403)) 'mėlyna
        c(BinaryResources.GetInt(895)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(405), BinaryResources.GetInt(405)) 'mėlyna
        c(BinaryResources.GetInt(322)) = Color.FromArgb(BinaryResources.GetInt(304), BinaryResources.GetInt(405), BinaryResources.GetInt(405)) 'mėlyna
        ' On the way to the blue-only group, blue holds the 444-led sequence and green steps back
        ' through the 1361-led, 424-led and 286-led sequences over this group and the next two.
        ' Red alternates, mirroring the green-to-blue bridge with green and blue exchanged.
        c(BinaryResources.GetInt(307)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(1361), BinaryResources.GetInt(444)) 'žydra zalsva
        c(BinaryResources.GetInt(433)) = Color.FromArgb(BinaryResources.GetInt(427), BinaryResources.GetInt(315), BinaryResources.GetInt(444)) 'žydra zalsva
        c(BinaryResources.GetInt(1096)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(433), BinaryResources.GetInt(441)) 'žydra zalsva
        c(BinaryResources.GetInt(428)) = Color.FromArgb(BinaryResources.GetInt(829), BinaryResources.GetInt(434), BinaryResources.GetInt(441)) 'žydra zalsva
        c(BinaryResources.GetInt(358)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(843), BinaryResources.GetInt(893)) 'žydra zalsva
        c(BinaryResources.GetInt(284)) = Color.FromArgb(BinaryResources.GetInt(389), BinaryResources.GetInt(371), BinaryResources.GetInt(893)) 'žydra zalsva
        c(BinaryResources.GetInt(392)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(1086), BinaryResources.GetInt(403)) 'žydra zalsva
        c(BinaryResources.GetInt(311)) = Color.FromArgb(BinaryResources.GetInt(312), BinaryResources.GetInt(1087), BinaryResources.GetInt(403)) 'žydra zalsva
        c(BinaryResources.GetInt(1100)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(294), BinaryResources.GetInt(405)) 'žydra zalsva
        c(BinaryResources.GetInt(378)) = Color.FromArgb(BinaryResources.GetInt(304), BinaryResources.GetInt(285), BinaryResources.GetInt(405)) 'žydra zalsva
        ' Green takes the 424-led sequence; red and blue keep the arguments of the group above.
        c(BinaryResources.GetInt(44)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(424), BinaryResources.GetInt(444)) 'žydra aqua
        c(BinaryResources.GetInt(894)) = Color.FromArgb(BinaryResources.GetInt(427), BinaryResources.GetInt(811), BinaryResources.GetInt(444)) 'žydra aqua
        c(BinaryResources.GetInt(1068)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(1088), BinaryResources.GetInt(441)) 'žydra aqua
        c(BinaryResources.GetInt(63)) = Color.FromArgb(BinaryResources.GetInt(829), BinaryResources.GetInt(447), BinaryResources.GetInt(441)) 'žydra aqua
        c(BinaryResources.GetInt(61)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(291), BinaryResources.GetInt(893)) 'žydra aqua
        c(BinaryResources.GetInt(302)) = Color.FromArgb(BinaryResources.GetInt(389), BinaryResources.GetInt(897), BinaryResources.GetInt(893)) 'žydra aqua
        c(BinaryResources.GetInt(1105)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(306), BinaryResources.GetInt(403)) 'žydra aqua
        c(BinaryResources.GetInt(447)) = Color.FromArgb(BinaryResources.GetInt(312), BinaryResources.GetInt(389), BinaryResources.GetInt(403)) 'žydra aqua
        c(BinaryResources.GetInt(343)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(257), BinaryResources.GetInt(405)) 'žydra aqua
        c(BinaryResources.GetInt(352)) = Color.FromArgb(BinaryResources.GetInt(304), BinaryResources.GetInt(321), BinaryResources.GetInt(405)) 'žydra aqua
        ' This group runs from here through the row writing slot GetInt(300), with green on the
        ' 286-led sequence. Its trailing labels change partway through, so when deciding which
        ' group a row belongs to, go by the arguments rather than the labels.
        c(BinaryResources.GetInt(435)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(286), BinaryResources.GetInt(444)) 'žydra aqua
        c(BinaryResources.GetInt(430)) = Color.FromArgb(BinaryResources.GetInt(427), BinaryResources.GetInt(1361), BinaryResources.GetInt(444)) 'žydra zalsva
        c(BinaryResources.GetInt(29)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(173), BinaryResources.GetInt(441)) 'žydra zalsva
        c(BinaryResources.GetInt(1518)) = Color.FromArgb(BinaryResources.GetInt(829), BinaryResources.GetInt(433), BinaryResources.GetInt(441)) 'žydra zalsva
        c(BinaryResources.GetInt(299)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(43), BinaryResources.GetInt(893)) 'violetine
        c(BinaryResources.GetInt(1519)) = Color.FromArgb(BinaryResources.GetInt(389), BinaryResources.GetInt(843), BinaryResources.GetInt(893)) 'violetine
        c(BinaryResources.GetInt(1520)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(71), BinaryResources.GetInt(403)) 'violetine
        c(BinaryResources.GetInt(445)) = Color.FromArgb(BinaryResources.GetInt(312), BinaryResources.GetInt(1086), BinaryResources.GetInt(403)) 'violetine
        c(BinaryResources.GetInt(450)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(66), BinaryResources.GetInt(405)) 'violetine
        c(BinaryResources.GetInt(300)) = Color.FromArgb(BinaryResources.GetInt(304), BinaryResources.GetInt(294), BinaryResources.GetInt(405)) 'violetine
        ' Blue alone carries the 444-led sequence, and red and green share the alternating values.
        ' It is the blue counterpart of the red-only and green-only groups.
        c(BinaryResources.GetInt(427)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(444)) 'violetine
        c(BinaryResources.GetInt(303)) = Color.FromArgb(BinaryResources.GetInt(427), BinaryResources.GetInt(427), BinaryResources.GetInt(444)) 'violetine
        c(BinaryResources.GetInt(875)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(441)) 'violetine
        c(BinaryResources.GetInt(434)) = Color.FromArgb(BinaryResources.GetInt(829), BinaryResources.GetInt(829), BinaryResources.GetInt(441)) 'violetine
        c(BinaryResources.GetInt(31)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(893)) 'violetine
        c(BinaryResources.GetInt(1101)) = Color.FromArgb(BinaryResources.GetInt(389), BinaryResources.GetInt(389), BinaryResources.GetInt(893)) 'violetine
        c(BinaryResources.GetInt(1521)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(403)) 'violetine
        c(BinaryResources.GetInt(397)) = Color.FromArgb(BinaryResources.GetInt(312), BinaryResources.GetInt(312), BinaryResources.GetInt(403)) 'violetine
        c(BinaryResources.GetInt(1522)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(405)) 'violetine
        c(BinaryResources.GetInt(1523)) = Color.FromArgb(BinaryResources.GetInt(304), BinaryResources.GetInt(304), BinaryResources.GetInt(405)) 'violetine
        ' On the way to the red-and-blue group, blue holds the 444-led sequence while red rises
        ' through the 286-led, 424-led and 1361-led sequences over this group and the next two.
        ' Green alternates.
        c(BinaryResources.GetInt(373)) = Color.FromArgb(BinaryResources.GetInt(286), BinaryResources.GetInt(1), BinaryResources.GetInt(444)) 'purpurine}
        c(BinaryResources.GetInt(423)) = Color.FromArgb(BinaryResources.GetInt(1361), BinaryResources.GetInt(427), BinaryResources.GetInt(444)) 'purpurine}
        c(BinaryResources.GetInt(404)) = Color.FromArgb(BinaryResources.GetInt(173), BinaryResources.GetInt(1), BinaryResources.GetInt(441)) 'purpurine}
        c(BinaryResources.GetInt(308)) = Color.FromArgb(BinaryResources.GetInt(433), BinaryResources.GetInt(829), BinaryResources.GetInt(441)) 'purpurine}
        c(BinaryResources.GetInt(1374)) = Color.FromArgb(BinaryResources.GetInt(43), BinaryResources.GetInt(1), BinaryResources.GetInt(893)) 'purpurine}
        c(BinaryResources.GetInt(380)) = Color.FromArgb(BinaryResources.GetInt(843), BinaryResources.GetInt(389), BinaryResources.GetInt(893)) 'purpurine}
        c(BinaryResources.GetInt(381)) = Color.FromArgb(BinaryResources.GetInt(71), BinaryResources.GetInt(1), BinaryResources.GetInt(403)) 'purpurine}
        c(BinaryResources.GetInt(442)) = Color.FromArgb(BinaryResources.GetInt(1086), BinaryResources.GetInt(312), BinaryResources.GetInt(403)) 'purpurine}
        c(BinaryResources.GetInt(399)) = Color.FromArgb(BinaryResources.GetInt(66), BinaryResources.GetInt(1), BinaryResources.GetInt(405)) 'purpurine}
        c(BinaryResources.GetInt(441)) = Color.FromArgb(BinaryResources.GetInt(294), BinaryResources.GetInt(304), BinaryResources.GetInt(405)) 'purpurine}
        ' Red takes the 424-led sequence; green and blue repeat the previous group's arguments.
        c(BinaryResources.GetInt(1360)) = Color.FromArgb(BinaryResources.GetInt(424), BinaryResources.GetInt(1), BinaryResources.GetInt(444)) 'purpurine}
        c(BinaryResources.GetInt(1361)) = Color.FromArgb(BinaryResources.GetInt(811), BinaryResources.GetInt(427), BinaryResources.GetInt(444)) 'purpurine}
        c(BinaryResources.GetInt(169)) = Color.FromArgb(BinaryResources.GetInt(1088), BinaryResources.GetInt(1), BinaryResources.GetInt(441)) 'purpurine}
        c(BinaryResources.GetInt(846)) = Color.FromArgb(BinaryResources.GetInt(447), BinaryResources.GetInt(829), BinaryResources.GetInt(441)) 'purpurine}
        c(BinaryResources.GetInt(1103)) = Color.FromArgb(BinaryResources.GetInt(291), BinaryResources.GetInt(1), BinaryResources.GetInt(893)) 'purpurine}
        c(BinaryResources.GetInt(382)) = Color.FromArgb(BinaryResources.GetInt(897), BinaryResources.GetInt(389), BinaryResources.GetInt(893)) 'purpurine}
        c(BinaryResources.GetInt(456)) = Color.FromArgb(BinaryResources.GetInt(306), BinaryResources.GetInt(1), BinaryResources.GetInt(403)) 'purpurine}
        c(BinaryResources.GetInt(1524)) = Color.FromArgb(BinaryResources.GetInt(389), BinaryResources.GetInt(312), BinaryResources.GetInt(403)) 'purpurine}
        c(BinaryResources.GetInt(431)) = Color.FromArgb(BinaryResources.GetInt(257), BinaryResources.GetInt(1), BinaryResources.GetInt(405)) 'purpurine}
        c(BinaryResources.GetInt(439)) = Color.FromArgb(BinaryResources.GetInt(321), BinaryResources.GetInt(304), BinaryResources.GetInt(405)) 'purpurine}
        ' Red takes the 1361-led sequence. In the next group red joins blue on the 444-led
        ' sequence.
        c(BinaryResources.GetInt(41)) = Color.FromArgb(BinaryResources.GetInt(1361), BinaryResources.GetInt(1), BinaryResources.GetInt(444)) 'ružava
        c(BinaryResources.GetInt(464)) = Color.FromArgb(BinaryResources.GetInt(315), BinaryResources.GetInt(427), BinaryResources.GetInt(444)) 'ružava
        c(BinaryResources.GetInt(1098)) = Color.FromArgb(BinaryResources.GetInt(433), BinaryResources.GetInt(1), BinaryResources.GetInt(441)) 'ružava
        c(BinaryResources.GetInt(1525)) = Color.FromArgb(BinaryResources.GetInt(434), BinaryResources.GetInt(829), BinaryResources.GetInt(441)) 'ružava
        c(BinaryResources.GetInt(870)) = Color.FromArgb(BinaryResources.GetInt(843), BinaryResources.GetInt(1), BinaryResources.GetInt(893)) 'ružava
        c(BinaryResources.GetInt(1526)) = Color.FromArgb(BinaryResources.GetInt(371), BinaryResources.GetInt(389), BinaryResources.GetInt(893)) 'ružava
        c(BinaryResources.GetInt(453)) = Color.FromArgb(BinaryResources.GetInt(1086), BinaryResources.GetInt(1), BinaryResources.GetInt(403)) 'ružava
        c(BinaryResources.GetInt(432)) = Color.FromArgb(BinaryResources.GetInt(1087), BinaryResources.GetInt(312), BinaryResources.GetInt(403)) 'ružava
        c(BinaryResources.GetInt(62)) = Color.FromArgb(BinaryResources.GetInt(294), BinaryResources.GetInt(1), BinaryResources.GetInt(405)) 'ružava
        c(BinaryResources.GetInt(408)) = Color.FromArgb(BinaryResources.GetInt(285), BinaryResources.GetInt(304), BinaryResources.GetInt(405)) 'ružava
        ' Red and blue share the 444-led sequence and green alternates. It is the last of the six
        ' groups where one or two channels carry the 444-led sequence.
        c(BinaryResources.GetInt(345)) = Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(1), BinaryResources.GetInt(444)) 'ružava
        c(BinaryResources.GetInt(314)) = Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(427), BinaryResources.GetInt(444)) 'ružava
        c(BinaryResources.GetInt(811)) = Color.FromArgb(BinaryResources.GetInt(441), BinaryResources.GetInt(1), BinaryResources.GetInt(441)) 'ružava
        c(BinaryResources.GetInt(318)) = Color.FromArgb(BinaryResources.GetInt(441), BinaryResources.GetInt(829), BinaryResources.GetInt(441)) 'ružava
        c(BinaryResources.GetInt(1527)) = Color.FromArgb(BinaryResources.GetInt(893), BinaryResources.GetInt(1), BinaryResources.GetInt(893)) 'ružava
        c(BinaryResources.GetInt(398)) = Color.FromArgb(BinaryResources.GetInt(893), BinaryResources.GetInt(389), BinaryResources.GetInt(893)) 'ružava
        c(BinaryResources.GetInt(421)) = Color.FromArgb(BinaryResources.GetInt(403), BinaryResources.GetInt(1), BinaryResources.GetInt(403)) 'ružava
        c(BinaryResources.GetInt(1528)) = Color.FromArgb(BinaryResources.GetInt(403), BinaryResources.GetInt(312), BinaryResources.GetInt(403)) 'ružava
        c(BinaryResources.GetInt(64)) = Color.FromArgb(BinaryResources.GetInt(405), BinaryResources.GetInt(1), BinaryResources.GetInt(405)) 'ružava
        c(BinaryResources.GetInt(1529)) = Color.FromArgb(BinaryResources.GetInt(405), BinaryResources.GetInt(304), BinaryResources.GetInt(405)) 'ružava
        ' The last three groups lead from the red-and-blue group back toward the red-only group at
        ' the top. Red stays on the 444-led sequence, green alternates, and blue steps down
        ' through the 1361-led, 424-led and 286-led sequences.
        c(BinaryResources.GetInt(1530)) = Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(1), BinaryResources.GetInt(1361)) 'ružava
        c(BinaryResources.GetInt(1531)) = Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(427), BinaryResources.GetInt(315)) 'ružava
        c(BinaryResources.GetInt(388)) = Color.FromArgb(BinaryResources.GetInt(441), BinaryResources.GetInt(1), BinaryResources.GetInt(433)) 'ružava
        c(BinaryResources.GetInt(407)) = Color.FromArgb(BinaryResources.GetInt(441), BinaryResources.GetInt(829), BinaryResources.GetInt(434)) 'ružava
        c(BinaryResources.GetInt(1532)) = Color.FromArgb(BinaryResources.GetInt(893), BinaryResources.GetInt(1), BinaryResources.GetInt(843)) 'ružava
        c(BinaryResources.GetInt(440)) = Color.FromArgb(BinaryResources.GetInt(893), BinaryResources.GetInt(389), BinaryResources.GetInt(371)) 'ružava
        c(BinaryResources.GetInt(802)) = Color.FromArgb(BinaryResources.GetInt(403), BinaryResources.GetInt(1), BinaryResources.GetInt(1086)) 'ružava
        c(BinaryResources.GetInt(326)) = Color.FromArgb(BinaryResources.GetInt(403), BinaryResources.GetInt(312), BinaryResources.GetInt(1087)) 'ružava
        c(BinaryResources.GetInt(319)) = Color.FromArgb(BinaryResources.GetInt(405), BinaryResources.GetInt(1), BinaryResources.GetInt(294)) 'ružava
        c(BinaryResources.GetInt(1533)) = Color.FromArgb(BinaryResources.GetInt(405), BinaryResources.GetInt(304), BinaryResources.GetInt(285)) 'ružava
        ' Blue takes the 424-led sequence; red and green repeat the previous group's arguments row
        ' for row.
        c(BinaryResources.GetInt(891)) = Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(1), BinaryResources.GetInt(424)) 'ružava
        c(BinaryResources.GetInt(325)) = Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(427), BinaryResources.GetInt(811)) 'ružava
        c(BinaryResources.GetInt(1350)) = Color.FromArgb(BinaryResources.GetInt(441), BinaryResources.GetInt(1), BinaryResources.GetInt(1088)) 'ružava
        c(BinaryResources.GetInt(1085)) = Color.FromArgb(BinaryResources.GetInt(441), BinaryResources.GetInt(829), BinaryResources.GetInt(447)) 'ružava
        c(BinaryResources.GetInt(315)) = Color.FromArgb(BinaryResources.GetInt(893), BinaryResources.GetInt(1), BinaryResources.GetInt(291)) 'ružava
        c(BinaryResources.GetInt(469)) = Color.FromArgb(BinaryResources.GetInt(893), BinaryResources.GetInt(389), BinaryResources.GetInt(897)) 'ružava
        c(BinaryResources.GetInt(330)) = Color.FromArgb(BinaryResources.GetInt(403), BinaryResources.GetInt(1), BinaryResources.GetInt(306)) 'ružava
        c(BinaryResources.GetInt(413)) = Color.FromArgb(BinaryResources.GetInt(403), BinaryResources.GetInt(312), BinaryResources.GetInt(389)) 'ružava
        c(BinaryResources.GetInt(329)) = Color.FromArgb(BinaryResources.GetInt(405), BinaryResources.GetInt(1), BinaryResources.GetInt(257)) 'ružava
        c(BinaryResources.GetInt(337)) = Color.FromArgb(BinaryResources.GetInt(405), BinaryResources.GetInt(304), BinaryResources.GetInt(321)) 'ružava
        ' Blue takes the 286-led sequence, the last bridge step. With this group the 24 groups are
        ' complete: six one- or two-channel groups and eighteen bridge groups, three between each
        ' neighbouring pair.
        c(BinaryResources.GetInt(351)) = Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(1), BinaryResources.GetInt(286)) 'ružava
        c(BinaryResources.GetInt(419)) = Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(427), BinaryResources.GetInt(1361)) 'ružava
        c(BinaryResources.GetInt(320)) = Color.FromArgb(BinaryResources.GetInt(441), BinaryResources.GetInt(1), BinaryResources.GetInt(173)) 'ružava
        c(BinaryResources.GetInt(847)) = Color.FromArgb(BinaryResources.GetInt(441), BinaryResources.GetInt(829), BinaryResources.GetInt(433)) 'ružava
        c(BinaryResources.GetInt(384)) = Color.FromArgb(BinaryResources.GetInt(893), BinaryResources.GetInt(1), BinaryResources.GetInt(43)) 'ružava
        c(BinaryResources.GetInt(1534)) = Color.FromArgb(BinaryResources.GetInt(893), BinaryResources.GetInt(389), BinaryResources.GetInt(843)) 'ružava
        c(BinaryResources.GetInt(438)) = Color.FromArgb(BinaryResources.GetInt(403), BinaryResources.GetInt(1), BinaryResources.GetInt(71)) 'ružava
        c(BinaryResources.GetInt(886)) = Color.FromArgb(BinaryResources.GetInt(403), BinaryResources.GetInt(312), BinaryResources.GetInt(1086)) 'ružava
        c(BinaryResources.GetInt(794)) = Color.FromArgb(BinaryResources.GetInt(405), BinaryResources.GetInt(1), BinaryResources.GetInt(66)) 'ružava
        c(BinaryResources.GetInt(1199)) = Color.FromArgb(BinaryResources.GetInt(405), BinaryResources.GetInt(304), BinaryResources.GetInt(294)) 'ružava
        ' Six rows with equal channels close the table. The last one writes slot GetInt(444), the
        ' same GetInt argument that bounds the search loop below, so it is the final slot the loop
        ' reaches.
        c(BinaryResources.GetInt(899)) = Color.FromArgb(BinaryResources.GetInt(263), BinaryResources.GetInt(263), BinaryResources.GetInt(263)) ' pilka
        c(BinaryResources.GetInt(873)) = Color.FromArgb(BinaryResources.GetInt(364), BinaryResources.GetInt(364), BinaryResources.GetInt(364)) ' pilka
        c(BinaryResources.GetInt(387)) = Color.FromArgb(BinaryResources.GetInt(1082), BinaryResources.GetInt(1082), BinaryResources.GetInt(1082)) ' pilka
        c(BinaryResources.GetInt(2097)) = Color.FromArgb(BinaryResources.GetInt(1083), BinaryResources.GetInt(1083), BinaryResources.GetInt(1083)) ' pilka
        c(BinaryResources.GetInt(324)) = Color.FromArgb(BinaryResources.GetInt(1360), BinaryResources.GetInt(1360), BinaryResources.GetInt(1360)) ' pilka
        c(BinaryResources.GetInt(444)) = Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(444), BinaryResources.GetInt(444)) ' pilka

        ''this find closest color in dxf_index_colors array:
        Dim colors As Color() = c
        ' The R, G and B properties of a Color are Byte. Copying them into Integer turns each
        ' subtraction below into Integer arithmetic. In VB, Byte minus Byte stays Byte, so with
        ' the default overflow checking a negative difference would raise OverflowException before
        ' Math.Abs ran.
        Dim r As Integer = rgbColor.R
        Dim g As Integer = rgbColor.G
        Dim b As Integer = rgbColor.B
        ' selIn holds the best slot found so far. It starts at GetInt(1), the same argument used
        ' for the loop's first index and for the first row's slot, and it is what the function
        ' returns when no entry scores below the starting clrMin.
        Dim selIn As Integer = BinaryResources.GetInt(1)
        ' clrMin holds the best score so far and starts at GetInt(3516). A score can only range
        ' from 0 to 765, that is three channels times the largest single difference of 255, so an
        ' entry replaces the starting slot only if its score is below this starting value.
        Dim clrMin As Integer = BinaryResources.GetInt(3516)
        ' VB reads the start, end and step once, when the loop begins. The end bound uses
        ' GetInt(444), the slot argument of the table's last row, and i advances by GetInt(0) each
        ' pass, so only the slots the stepping lands on are compared. If the end falls below the
        ' start and the step is positive, the body never runs and the starting selIn is returned.
        For i As Integer = BinaryResources.GetInt(1) To BinaryResources.GetInt(444) Step BinaryResources.GetInt(0)
            ' colors refers to the same array object as c, not a copy, so this reads the entries
            ' written above. A slot in the loop's range that no row wrote holds the default Color,
            ' with R, G and B of 0, and is scored like any black entry.
            Dim clrCurr As Color = colors(i)
            ' Each difference lies in 0 to 255 because both operands are channel values. Math.Abs
            ' makes a channel that is too high cost exactly as much as one too low by the same
            ' amount.
            Dim rDiff As Integer = Math.Abs(r - clrCurr.R)
            Dim gDiff As Integer = Math.Abs(g - clrCurr.G)
            Dim bDiff As Integer = Math.Abs(b - clrCurr.B)
            ' The score is the sum of absolute channel differences, which is the Manhattan
            ' distance in RGB. For example, an input of (200, 100, 50) against an entry of (180,
            ' 120, 50) scores 20 + 20 + 0 = 40. All three channels weigh the same and no
            ' perceptual model is applied, so entries that look quite different can tie.
            Dim currVal As Integer = rDiff + gDiff + bDiff
            ' The test is strict, so on a tie the slot reached first keeps its place. Continuing
            ' the example, a later entry of (210, 90, 70) scores 10 + 10 + 20 = 40 too and does
            ' not replace the slot that reached 40 first. A score of 0, an exact match, cannot be
            ' beaten, though the loop still runs to its end.
            If currVal < clrMin Then
                ' clrMin and selIn change together, so after any update selIn names the slot whose
                ' score clrMin holds. The next comparison is then made against the best score seen
                ' so far rather than against the last one.
                clrMin = currVal
                selIn = i
            End If
        Next
        ' The result is a slot index, not a color. getDXFcolor turns a slot back into a Color, but
        ' it builds its own table, so the round trip gives back the same components only where its
        ' row for that slot matches the row used here.
        Return selIn
    End Function

    ''' <summary>
    ''' Returns the Color stored at colorIndex in a table built fresh on each call. Nothing checks
    ''' colorIndex: a value below 0, or at or above GetInt(1084), throws IndexOutOfRangeException at
    ''' the return. Filled slots come back opaque from the three-argument FromArgb; a slot no row
    ''' fills comes back as the default Color, with alpha 0, which a caller can detect only by
    ''' checking A.
    ''' </summary>
    Friend Function getDXFcolor(colorIndex As Integer) As Color
        ' Both tables use the length expression GetInt(1084). So long as GetInt gives the same
        ' result for the same argument, any index the search function returns is also in range
        ' here. The array is local again, so each call performs all 257 assignments below before
        ' reading one slot.
        Dim c(0 To BinaryResources.GetInt(1084) - 1) As Color

        ' The 256 rows from here to the grey group repeat, row for row and argument for argument,
        ' the rows of getClosestDXFcolorByRGB, in the same order. An edit to one list does not
        ' reach the other, so the search and this lookup agree on what a slot holds only while
        ' both lists carry the same change.
        c(BinaryResources.GetInt(1)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1)) 'ZAD
        ' As in the search table, this row and the six after it, together with the row above,
        ' place GetInt(1) and GetInt(444) across the three channels in each of the eight possible
        ' ways. A colorIndex equal to one of these slots returns one of those eight mixes.
        c(BinaryResources.GetInt(0)) = Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(1), BinaryResources.GetInt(1)) 'Raudona
        c(BinaryResources.GetInt(3)) = Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(444), BinaryResources.GetInt(1)) 'Geltona
        c(BinaryResources.GetInt(2)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(444), BinaryResources.GetInt(1)) 'Žalia
        c(BinaryResources.GetInt(15)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(444), BinaryResources.GetInt(444)) ' žydra
        c(BinaryResources.GetInt(16)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(444)) ' Melynas
        c(BinaryResources.GetInt(17)) = Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(1), BinaryResources.GetInt(444)) ' violetine
        c(BinaryResources.GetInt(18)) = Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(444), BinaryResources.GetInt(444)) ' balta
        ' These two rows repeat a single argument across all three channels, so the colors
        ' returned for their slots have equal red, green and blue.
        c(BinaryResources.GetInt(19)) = Color.FromArgb(BinaryResources.GetInt(334), BinaryResources.GetInt(334), BinaryResources.GetInt(334)) ' pilka
        c(BinaryResources.GetInt(20)) = Color.FromArgb(BinaryResources.GetInt(882), BinaryResources.GetInt(882), BinaryResources.GetInt(882)) ' balkšva
        ' The red-only group, from the row writing slot GetInt(21) to the one writing slot
        ' GetInt(66). Red follows the 444-led sequence and green and blue share the alternating
        ' values, matching the search table's group row for row.
        c(BinaryResources.GetInt(21)) = Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(1), BinaryResources.GetInt(1)) ' raudona
        c(BinaryResources.GetInt(22)) = Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(427), BinaryResources.GetInt(427)) ' raudona
        c(BinaryResources.GetInt(23)) = Color.FromArgb(BinaryResources.GetInt(441), BinaryResources.GetInt(1), BinaryResources.GetInt(1)) ' raudona'
        c(BinaryResources.GetInt(24)) = Color.FromArgb(BinaryResources.GetInt(441), BinaryResources.GetInt(829), BinaryResources.GetInt(829)) ' raudona'
        c(BinaryResources.GetInt(25)) = Color.FromArgb(BinaryResources.GetInt(893), BinaryResources.GetInt(1), BinaryResources.GetInt(1)) ' raudona'
        c(BinaryResources.GetInt(26)) = Color.FromArgb(BinaryResources.GetInt(893), BinaryResources.GetInt(389), BinaryResources.GetInt(389)) ' raudona'
        c(BinaryResources.GetInt(27)) = Color.FromArgb(BinaryResources.GetInt(403), BinaryResources.GetInt(1), BinaryResources.GetInt(1)) ' raudona'
        c(BinaryResources.GetInt(28)) = Color.FromArgb(BinaryResources.GetInt(403), BinaryResources.GetInt(312), BinaryResources.GetInt(312)) ' raudona'
        c(BinaryResources.GetInt(14)) = Color.FromArgb(BinaryResources.GetInt(405), BinaryResources.GetInt(1), BinaryResources.GetInt(1)) ' raudona'
        c(BinaryResources.GetInt(66)) = Color.FromArgb(BinaryResources.GetInt(405), BinaryResources.GetInt(304), BinaryResources.GetInt(304)) ' raudona'
        ' The first bridge group, slots GetInt(42) to GetInt(75), with green on the 286-led
        ' sequence. Its entries are the same as in the search table, so a slot found there returns
        ' the identical color here.
        c(BinaryResources.GetInt(42)) = Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(286), BinaryResources.GetInt(1)) ' oranž.
        c(BinaryResources.GetInt(67)) = Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(1361), BinaryResources.GetInt(427)) ' oranž.
        c(BinaryResources.GetInt(68)) = Color.FromArgb(BinaryResources.GetInt(441), BinaryResources.GetInt(173), BinaryResources.GetInt(1)) ' oranž.
        c(BinaryResources.GetInt(69)) = Color.FromArgb(BinaryResources.GetInt(441), BinaryResources.GetInt(433), BinaryResources.GetInt(829)) ' oranž.
        c(BinaryResources.GetInt(70)) = Color.FromArgb(BinaryResources.GetInt(893), BinaryResources.GetInt(43), BinaryResources.GetInt(1)) ' oranž.
        c(BinaryResources.GetInt(71)) = Color.FromArgb(BinaryResources.GetInt(893), BinaryResources.GetInt(843), BinaryResources.GetInt(389)) ' oranž.
        c(BinaryResources.GetInt(72)) = Color.FromArgb(BinaryResources.GetInt(403), BinaryResources.GetInt(71), BinaryResources.GetInt(1)) ' oranž.
        c(BinaryResources.GetInt(73)) = Color.FromArgb(BinaryResources.GetInt(403), BinaryResources.GetInt(1086), BinaryResources.GetInt(312)) ' oranž.
        c(BinaryResources.GetInt(74)) = Color.FromArgb(BinaryResources.GetInt(405), BinaryResources.GetInt(66), BinaryResources.GetInt(1)) ' oranž.
        c(BinaryResources.GetInt(75)) = Color.FromArgb(BinaryResources.GetInt(405), BinaryResources.GetInt(294), BinaryResources.GetInt(304)) ' oranž.
        ' Slots GetInt(76) to GetInt(257): green on the 424-led sequence, with red and blue
        ' unchanged from the group above.
        c(BinaryResources.GetInt(76)) = Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(424), BinaryResources.GetInt(1)) ' ruda/tamsiai gelsva
        c(BinaryResources.GetInt(43)) = Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(811), BinaryResources.GetInt(427)) ' ruda/tamsiai gelsva
        c(BinaryResources.GetInt(77)) = Color.FromArgb(BinaryResources.GetInt(441), BinaryResources.GetInt(1088), BinaryResources.GetInt(1)) ' ruda/tamsiai gelsva
        c(BinaryResources.GetInt(78)) = Color.FromArgb(BinaryResources.GetInt(441), BinaryResources.GetInt(447), BinaryResources.GetInt(829)) ' ruda/tamsiai gelsva
        c(BinaryResources.GetInt(79)) = Color.FromArgb(BinaryResources.GetInt(893), BinaryResources.GetInt(291), BinaryResources.GetInt(1)) ' ruda/tamsiai gelsva
        c(BinaryResources.GetInt(80)) = Color.FromArgb(BinaryResources.GetInt(893), BinaryResources.GetInt(897), BinaryResources.GetInt(389)) ' ruda/tamsiai gelsva
        c(BinaryResources.GetInt(81)) = Color.FromArgb(BinaryResources.GetInt(403), BinaryResources.GetInt(306), BinaryResources.GetInt(1)) ' ruda/tamsiai gelsva
        c(BinaryResources.GetInt(82)) = Color.FromArgb(BinaryResources.GetInt(403), BinaryResources.GetInt(389), BinaryResources.GetInt(312)) ' ruda/tamsiai gelsva
        c(BinaryResources.GetInt(256)) = Color.FromArgb(BinaryResources.GetInt(405), BinaryResources.GetInt(257), BinaryResources.GetInt(1)) ' ruda/tamsiai gelsva
        c(BinaryResources.GetInt(257)) = Color.FromArgb(BinaryResources.GetInt(405), BinaryResources.GetInt(321), BinaryResources.GetInt(304)) ' ruda/tamsiai gelsva
        ' Slots GetInt(37) to GetInt(262): green on the 1361-led sequence, the last step before
        ' red and green share the 444-led sequence.
        c(BinaryResources.GetInt(37)) = Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(1361), BinaryResources.GetInt(1)) ' ruda/rausva
        c(BinaryResources.GetInt(39)) = Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(315), BinaryResources.GetInt(427)) ' ruda/rausva
        c(BinaryResources.GetInt(172)) = Color.FromArgb(BinaryResources.GetInt(441), BinaryResources.GetInt(433), BinaryResources.GetInt(1)) ' ruda/rausva
        c(BinaryResources.GetInt(258)) = Color.FromArgb(BinaryResources.GetInt(441), BinaryResources.GetInt(434), BinaryResources.GetInt(829)) ' ruda/rausva
        c(BinaryResources.GetInt(259)) = Color.FromArgb(BinaryResources.GetInt(893), BinaryResources.GetInt(843), BinaryResources.GetInt(1)) ' ruda/rausva
        c(BinaryResources.GetInt(260)) = Color.FromArgb(BinaryResources.GetInt(893), BinaryResources.GetInt(371), BinaryResources.GetInt(389)) ' ruda/rausva
        c(BinaryResources.GetInt(173)) = Color.FromArgb(BinaryResources.GetInt(403), BinaryResources.GetInt(1086), BinaryResources.GetInt(1)) ' ruda/rausva
        c(BinaryResources.GetInt(261)) = Color.FromArgb(BinaryResources.GetInt(403), BinaryResources.GetInt(1087), BinaryResources.GetInt(312)) ' ruda/rausva
        c(BinaryResources.GetInt(174)) = Color.FromArgb(BinaryResources.GetInt(405), BinaryResources.GetInt(294), BinaryResources.GetInt(1)) ' ruda/rausva
        c(BinaryResources.GetInt(262)) = Color.FromArgb(BinaryResources.GetInt(405), BinaryResources.GetInt(285), BinaryResources.GetInt(304)) ' ruda/rausva
        ' The red-and-green group, slots GetInt(54) to GetInt(294). Red and green carry the same
        ' argument in every row, so each color returned from these slots has equal red and green.
        c(BinaryResources.GetInt(54)) = Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(444), BinaryResources.GetInt(1)) ' zeltona
        c(BinaryResources.GetInt(263)) = Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(444), BinaryResources.GetInt(427)) ' zeltona
        c(BinaryResources.GetInt(306)) = Color.FromArgb(BinaryResources.GetInt(441), BinaryResources.GetInt(441), BinaryResources.GetInt(1)) ' zeltona
        c(BinaryResources.GetInt(304)) = Color.FromArgb(BinaryResources.GetInt(441), BinaryResources.GetInt(441), BinaryResources.GetInt(829)) ' zeltona/olyvine
        c(BinaryResources.GetInt(301)) = Color.FromArgb(BinaryResources.GetInt(893), BinaryResources.GetInt(893), BinaryResources.GetInt(1)) ' zeltona/olyvine
        c(BinaryResources.GetInt(293)) = Color.FromArgb(BinaryResources.GetInt(893), BinaryResources.GetInt(893), BinaryResources.GetInt(389)) ' zeltona/olyvine
        c(BinaryResources.GetInt(390)) = Color.FromArgb(BinaryResources.GetInt(403), BinaryResources.GetInt(403), BinaryResources.GetInt(1)) ' zeltona/olyvine
        c(BinaryResources.GetInt(298)) = Color.FromArgb(BinaryResources.GetInt(403), BinaryResources.GetInt(403), BinaryResources.GetInt(312)) ' zeltona/olyvine
        c(BinaryResources.GetInt(296)) = Color.FromArgb(BinaryResources.GetInt(405), BinaryResources.GetInt(405), BinaryResources.GetInt(1)) ' zeltona/olyvine
        c(BinaryResources.GetInt(294)) = Color.FromArgb(BinaryResources.GetInt(405), BinaryResources.GetInt(405), BinaryResources.GetInt(304)) ' zeltona/olyvine
        ' Slots GetInt(290) to GetInt(312) mirror the group at slots GetInt(37) to GetInt(262)
        ' with red and green swapped, so each pair of corresponding slots returns colors whose red
        ' and green values are exchanged.
        c(BinaryResources.GetInt(290)) = Color.FromArgb(BinaryResources.GetInt(1361), BinaryResources.GetInt(444), BinaryResources.GetInt(1)) ' žaluma/geltona
        c(BinaryResources.GetInt(342)) = Color.FromArgb(BinaryResources.GetInt(315), BinaryResources.GetInt(444), BinaryResources.GetInt(427)) ' žaluma/geltona
        c(BinaryResources.GetInt(288)) = Color.FromArgb(BinaryResources.GetInt(433), BinaryResources.GetInt(441), BinaryResources.GetInt(1)) ' žaluma/geltona
        c(BinaryResources.GetInt(286)) = Color.FromArgb(BinaryResources.GetInt(434), BinaryResources.GetInt(441), BinaryResources.GetInt(829)) ' žaluma/geltona
        c(BinaryResources.GetInt(291)) = Color.FromArgb(BinaryResources.GetInt(843), BinaryResources.GetInt(893), BinaryResources.GetInt(1)) ' žaluma/geltona
        c(BinaryResources.GetInt(334)) = Color.FromArgb(BinaryResources.GetInt(371), BinaryResources.GetInt(893), BinaryResources.GetInt(389)) ' žaluma/geltona
        c(BinaryResources.GetInt(321)) = Color.FromArgb(BinaryResources.GetInt(1086), BinaryResources.GetInt(403), BinaryResources.GetInt(1)) ' žaluma/geltona
        c(BinaryResources.GetInt(292)) = Color.FromArgb(BinaryResources.GetInt(1087), BinaryResources.GetInt(403), BinaryResources.GetInt(312)) ' žaluma/geltona
        c(BinaryResources.GetInt(332)) = Color.FromArgb(BinaryResources.GetInt(294), BinaryResources.GetInt(405), BinaryResources.GetInt(1)) ' žaluma/geltona
        c(BinaryResources.GetInt(312)) = Color.FromArgb(BinaryResources.GetInt(285), BinaryResources.GetInt(405), BinaryResources.GetInt(304)) ' žaluma/geltona
        ' Slots GetInt(295) to GetInt(405): red on the 424-led sequence, green on the 444-led
        ' sequence and blue alternating.
        c(BinaryResources.GetInt(295)) = Color.FromArgb(BinaryResources.GetInt(424), BinaryResources.GetInt(444), BinaryResources.GetInt(1)) ' žalia zaliai gelsva
        c(BinaryResources.GetInt(333)) = Color.FromArgb(BinaryResources.GetInt(811), BinaryResources.GetInt(444), BinaryResources.GetInt(427)) ' žalia zaliai gelsva
        c(BinaryResources.GetInt(331)) = Color.FromArgb(BinaryResources.GetInt(1088), BinaryResources.GetInt(441), BinaryResources.GetInt(1)) ' žalia zaliai gelsva
        c(BinaryResources.GetInt(285)) = Color.FromArgb(BinaryResources.GetInt(447), BinaryResources.GetInt(441), BinaryResources.GetInt(829)) ' žalia zaliai gelsva
        c(BinaryResources.GetInt(363)) = Color.FromArgb(BinaryResources.GetInt(291), BinaryResources.GetInt(893), BinaryResources.GetInt(1)) ' žalia zaliai gelsva
        c(BinaryResources.GetInt(379)) = Color.FromArgb(BinaryResources.GetInt(897), BinaryResources.GetInt(893), BinaryResources.GetInt(389)) ' žalia zaliai gelsva
        c(BinaryResources.GetInt(376)) = Color.FromArgb(BinaryResources.GetInt(306), BinaryResources.GetInt(403), BinaryResources.GetInt(1)) ' žalia zaliai gelsva
        c(BinaryResources.GetInt(396)) = Color.FromArgb(BinaryResources.GetInt(389), BinaryResources.GetInt(403), BinaryResources.GetInt(312)) ' žalia zaliai gelsva
        c(BinaryResources.GetInt(1086)) = Color.FromArgb(BinaryResources.GetInt(257), BinaryResources.GetInt(405), BinaryResources.GetInt(1)) ' žalia zaliai gelsva
        c(BinaryResources.GetInt(405)) = Color.FromArgb(BinaryResources.GetInt(321), BinaryResources.GetInt(405), BinaryResources.GetInt(304)) ' žalia zaliai gelsva
        ' Slots GetInt(364) to GetInt(830): red on the 286-led sequence, the last step before the
        ' green-only group.
        c(BinaryResources.GetInt(364)) = Color.FromArgb(BinaryResources.GetInt(286), BinaryResources.GetInt(444), BinaryResources.GetInt(1)) ' žalia akvamarino
        c(BinaryResources.GetInt(297)) = Color.FromArgb(BinaryResources.GetInt(1361), BinaryResources.GetInt(444), BinaryResources.GetInt(427)) ' žalia akvamarino
        c(BinaryResources.GetInt(458)) = Color.FromArgb(BinaryResources.GetInt(173), BinaryResources.GetInt(441), BinaryResources.GetInt(1)) ' žalia akvamarino
        c(BinaryResources.GetInt(344)) = Color.FromArgb(BinaryResources.GetInt(433), BinaryResources.GetInt(441), BinaryResources.GetInt(829)) ' žalia akvamarino
        c(BinaryResources.GetInt(410)) = Color.FromArgb(BinaryResources.GetInt(43), BinaryResources.GetInt(893), BinaryResources.GetInt(1)) ' žalia akvamarino
        c(BinaryResources.GetInt(350)) = Color.FromArgb(BinaryResources.GetInt(843), BinaryResources.GetInt(893), BinaryResources.GetInt(389)) ' žalia akvamarino
        c(BinaryResources.GetInt(389)) = Color.FromArgb(BinaryResources.GetInt(71), BinaryResources.GetInt(403), BinaryResources.GetInt(1)) ' žalia akvamarino
        c(BinaryResources.GetInt(359)) = Color.FromArgb(BinaryResources.GetInt(1086), BinaryResources.GetInt(403), BinaryResources.GetInt(312)) ' žalia akvamarino
        c(BinaryResources.GetInt(305)) = Color.FromArgb(BinaryResources.GetInt(66), BinaryResources.GetInt(405), BinaryResources.GetInt(1)) ' žalia akvamarino
        c(BinaryResources.GetInt(830)) = Color.FromArgb(BinaryResources.GetInt(294), BinaryResources.GetInt(405), BinaryResources.GetInt(304)) ' žalia akvamarino
        ' The green-only group, slots GetInt(362) to GetInt(33). Red and blue share the
        ' alternating values, so a color returned from these slots has equal red and blue.
        c(BinaryResources.GetInt(362)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(444), BinaryResources.GetInt(1)) ' žalia zaliai melyna
        c(BinaryResources.GetInt(448)) = Color.FromArgb(BinaryResources.GetInt(427), BinaryResources.GetInt(444), BinaryResources.GetInt(427)) ' žalia zaliai melyna
        c(BinaryResources.GetInt(786)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(441), BinaryResources.GetInt(1)) ' žalia zaliai melyna
        c(BinaryResources.GetInt(1089)) = Color.FromArgb(BinaryResources.GetInt(829), BinaryResources.GetInt(441), BinaryResources.GetInt(829)) ' žalia zaliai melyna
        c(BinaryResources.GetInt(1088)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(893), BinaryResources.GetInt(1)) ' žalia zaliai melyna
        c(BinaryResources.GetInt(1087)) = Color.FromArgb(BinaryResources.GetInt(389), BinaryResources.GetInt(893), BinaryResources.GetInt(389)) 'žalia zaliai melyna
        c(BinaryResources.GetInt(843)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(403), BinaryResources.GetInt(1)) 'žalia zaliai melyna
        c(BinaryResources.GetInt(374)) = Color.FromArgb(BinaryResources.GetInt(312), BinaryResources.GetInt(403), BinaryResources.GetInt(312)) 'žalia zaliai melyna
        c(BinaryResources.GetInt(461)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(405), BinaryResources.GetInt(1)) 'žalia zaliai melyna
        c(BinaryResources.GetInt(33)) = Color.FromArgb(BinaryResources.GetInt(304), BinaryResources.GetInt(405), BinaryResources.GetInt(304)) 'žalia zaliai melyna
        ' Slots GetInt(45) to GetInt(289): blue on the 286-led sequence, the first of three bridge
        ' groups toward the green-and-blue group.
        c(BinaryResources.GetInt(45)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(444), BinaryResources.GetInt(286)) 'žalsva zaliai melyna
        c(BinaryResources.GetInt(874)) = Color.FromArgb(BinaryResources.GetInt(427), BinaryResources.GetInt(444), BinaryResources.GetInt(1361)) 'žalsva zaliai melyna
        c(BinaryResources.GetInt(310)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(441), BinaryResources.GetInt(173)) 'žalsva zaliai melyna
        c(BinaryResources.GetInt(871)) = Color.FromArgb(BinaryResources.GetInt(829), BinaryResources.GetInt(441), BinaryResources.GetInt(433)) 'žalsva zaliai melyna
        c(BinaryResources.GetInt(403)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(893), BinaryResources.GetInt(43)) 'žalsva zaliai melyna
        c(BinaryResources.GetInt(1082)) = Color.FromArgb(BinaryResources.GetInt(389), BinaryResources.GetInt(893), BinaryResources.GetInt(843)) 'žalsva zaliai melyna
        c(BinaryResources.GetInt(892)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(403), BinaryResources.GetInt(71)) 'žalsva zaliai melyna
        c(BinaryResources.GetInt(897)) = Color.FromArgb(BinaryResources.GetInt(312), BinaryResources.GetInt(403), BinaryResources.GetInt(1086)) 'žalsva zaliai melyna
        c(BinaryResources.GetInt(908)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(405), BinaryResources.GetInt(66)) 'žalsva zaliai melyna
        c(BinaryResources.GetInt(289)) = Color.FromArgb(BinaryResources.GetInt(304), BinaryResources.GetInt(405), BinaryResources.GetInt(294)) 'žalsva zaliai melyna
        ' Slots GetInt(35) to GetInt(375): blue on the 424-led sequence, with red and green
        ' unchanged from the group above.
        c(BinaryResources.GetInt(35)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(444), BinaryResources.GetInt(424)) 'žalsva aqua"
        c(BinaryResources.GetInt(1099)) = Color.FromArgb(BinaryResources.GetInt(427), BinaryResources.GetInt(444), BinaryResources.GetInt(811)) 'žalsva aqua"
        c(BinaryResources.GetInt(34)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(441), BinaryResources.GetInt(1088)) 'žalsva aqua"
        c(BinaryResources.GetInt(36)) = Color.FromArgb(BinaryResources.GetInt(829), BinaryResources.GetInt(441), BinaryResources.GetInt(447)) 'žalsva aqua"
        c(BinaryResources.GetInt(360)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(893), BinaryResources.GetInt(291)) 'žalsva aqua"
        c(BinaryResources.GetInt(415)) = Color.FromArgb(BinaryResources.GetInt(389), BinaryResources.GetInt(893), BinaryResources.GetInt(897)) 'žalsva aqua"
        c(BinaryResources.GetInt(309)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(403), BinaryResources.GetInt(306)) 'žalsva aqua"
        c(BinaryResources.GetInt(313)) = Color.FromArgb(BinaryResources.GetInt(312), BinaryResources.GetInt(403), BinaryResources.GetInt(389)) 'žalsva aqua"
        c(BinaryResources.GetInt(371)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(405), BinaryResources.GetInt(257)) 'žalsva aqua"
        c(BinaryResources.GetInt(375)) = Color.FromArgb(BinaryResources.GetInt(304), BinaryResources.GetInt(405), BinaryResources.GetInt(321)) 'žalsva aqua"
        ' Slots GetInt(38) to GetInt(893): blue on the 1361-led sequence.
        c(BinaryResources.GetInt(38)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(444), BinaryResources.GetInt(1361)) 'mėlyna žalsva
        c(BinaryResources.GetInt(287)) = Color.FromArgb(BinaryResources.GetInt(427), BinaryResources.GetInt(444), BinaryResources.GetInt(315)) 'mėlyna žalsva
        c(BinaryResources.GetInt(1102)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(441), BinaryResources.GetInt(433)) 'mėlyna žalsva
        c(BinaryResources.GetInt(468)) = Color.FromArgb(BinaryResources.GetInt(829), BinaryResources.GetInt(441), BinaryResources.GetInt(434)) 'mėlyna žalsva
        c(BinaryResources.GetInt(586)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(893), BinaryResources.GetInt(843)) 'mėlyna žalsva
        c(BinaryResources.GetInt(377)) = Color.FromArgb(BinaryResources.GetInt(389), BinaryResources.GetInt(893), BinaryResources.GetInt(371)) 'mėlyna žalsva
        c(BinaryResources.GetInt(829)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(403), BinaryResources.GetInt(1086)) 'mėlyna žalsva
        c(BinaryResources.GetInt(424)) = Color.FromArgb(BinaryResources.GetInt(312), BinaryResources.GetInt(403), BinaryResources.GetInt(1087)) 'mėlyna žalsva
        c(BinaryResources.GetInt(882)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(405), BinaryResources.GetInt(294)) 'mėlyna žalsva
        c(BinaryResources.GetInt(893)) = Color.FromArgb(BinaryResources.GetInt(304), BinaryResources.GetInt(405), BinaryResources.GetInt(285)) 'mėlyna žalsva
        ' The green-and-blue group, slots GetInt(1083) to GetInt(322). Green and blue share an
        ' argument in every row and red alternates.
        c(BinaryResources.GetInt(1083)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(444), BinaryResources.GetInt(444)) 'mėlyna
        c(BinaryResources.GetInt(446)) = Color.FromArgb(BinaryResources.GetInt(427), BinaryResources.GetInt(444), BinaryResources.GetInt(444)) 'mėlyna
        c(BinaryResources.GetInt(1582)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(441), BinaryResources.GetInt(441)) 'mėlyna
        c(BinaryResources.GetInt(900)) = Color.FromArgb(BinaryResources.GetInt(829), BinaryResources.GetInt(441), BinaryResources.GetInt(441)) 'mėlyna
        c(BinaryResources.GetInt(1516)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(893), BinaryResources.GetInt(893)) 'mėlyna
        c(BinaryResources.GetInt(1517)) = Color.FromArgb(BinaryResources.GetInt(389), BinaryResources.GetInt(893), BinaryResources.GetInt(893)) 'mėlyna
        c(BinaryResources.GetInt(32)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(403), BinaryResources.GetInt(403)) 'mėlyna
        c(BinaryResources.GetInt(30)) = Color.FromArgb(BinaryResources.GetInt(312), BinaryResources.GetInt(403), BinaryResources.GetInt(403)) 'mėlyna
        c(BinaryResources.GetInt(895)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(405), BinaryResources.GetInt(405)) 'mėlyna
        c(BinaryResources.GetInt(322)) = Color.FromArgb(BinaryResources.GetInt(304), BinaryResources.GetInt(405), BinaryResources.GetInt(405)) 'mėlyna
        ' Slots GetInt(307) to GetInt(378): blue on the 444-led sequence and green on the 1361-led
        ' sequence, stepping toward the blue-only group.
        c(BinaryResources.GetInt(307)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(1361), BinaryResources.GetInt(444)) 'žydra zalsva
        c(BinaryResources.GetInt(433)) = Color.FromArgb(BinaryResources.GetInt(427), BinaryResources.GetInt(315), BinaryResources.GetInt(444)) 'žydra zalsva
        c(BinaryResources.GetInt(1096)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(433), BinaryResources.GetInt(441)) 'žydra zalsva
        c(BinaryResources.GetInt(428)) = Color.FromArgb(BinaryResources.GetInt(829), BinaryResources.GetInt(434), BinaryResources.GetInt(441)) 'žydra zalsva
        c(BinaryResources.GetInt(358)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(843), BinaryResources.GetInt(893)) 'žydra zalsva
        c(BinaryResources.GetInt(284)) = Color.FromArgb(BinaryResources.GetInt(389), BinaryResources.GetInt(371), BinaryResources.GetInt(893)) 'žydra zalsva
        c(BinaryResources.GetInt(392)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(1086), BinaryResources.GetInt(403)) 'žydra zalsva
        c(BinaryResources.GetInt(311)) = Color.FromArgb(BinaryResources.GetInt(312), BinaryResources.GetInt(1087), BinaryResources.GetInt(403)) 'žydra zalsva
        c(BinaryResources.GetInt(1100)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(294), BinaryResources.GetInt(405)) 'žydra zalsva
        c(BinaryResources.GetInt(378)) = Color.FromArgb(BinaryResources.GetInt(304), BinaryResources.GetInt(285), BinaryResources.GetInt(405)) 'žydra zalsva
        ' Slots GetInt(44) to GetInt(352): green on the 424-led sequence.
        c(BinaryResources.GetInt(44)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(424), BinaryResources.GetInt(444)) 'žydra aqua
        c(BinaryResources.GetInt(894)) = Color.FromArgb(BinaryResources.GetInt(427), BinaryResources.GetInt(811), BinaryResources.GetInt(444)) 'žydra aqua
        c(BinaryResources.GetInt(1068)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(1088), BinaryResources.GetInt(441)) 'žydra aqua
        c(BinaryResources.GetInt(63)) = Color.FromArgb(BinaryResources.GetInt(829), BinaryResources.GetInt(447), BinaryResources.GetInt(441)) 'žydra aqua
        c(BinaryResources.GetInt(61)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(291), BinaryResources.GetInt(893)) 'žydra aqua
        c(BinaryResources.GetInt(302)) = Color.FromArgb(BinaryResources.GetInt(389), BinaryResources.GetInt(897), BinaryResources.GetInt(893)) 'žydra aqua
        c(BinaryResources.GetInt(1105)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(306), BinaryResources.GetInt(403)) 'žydra aqua
        c(BinaryResources.GetInt(447)) = Color.FromArgb(BinaryResources.GetInt(312), BinaryResources.GetInt(389), BinaryResources.GetInt(403)) 'žydra aqua
        c(BinaryResources.GetInt(343)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(257), BinaryResources.GetInt(405)) 'žydra aqua
        c(BinaryResources.GetInt(352)) = Color.FromArgb(BinaryResources.GetInt(304), BinaryResources.GetInt(321), BinaryResources.GetInt(405)) 'žydra aqua
        ' Slots GetInt(435) to GetInt(300) form one group with green on the 286-led sequence,
        ' although the trailing labels change inside it. Keep the ten rows together when moving or
        ' comparing them against the search table.
        c(BinaryResources.GetInt(435)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(286), BinaryResources.GetInt(444)) 'žydra aqua
        c(BinaryResources.GetInt(430)) = Color.FromArgb(BinaryResources.GetInt(427), BinaryResources.GetInt(1361), BinaryResources.GetInt(444)) 'žydra zalsva
        c(BinaryResources.GetInt(29)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(173), BinaryResources.GetInt(441)) 'žydra zalsva
        c(BinaryResources.GetInt(1518)) = Color.FromArgb(BinaryResources.GetInt(829), BinaryResources.GetInt(433), BinaryResources.GetInt(441)) 'žydra zalsva
        c(BinaryResources.GetInt(299)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(43), BinaryResources.GetInt(893)) 'violetine
        c(BinaryResources.GetInt(1519)) = Color.FromArgb(BinaryResources.GetInt(389), BinaryResources.GetInt(843), BinaryResources.GetInt(893)) 'violetine
        c(BinaryResources.GetInt(1520)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(71), BinaryResources.GetInt(403)) 'violetine
        c(BinaryResources.GetInt(445)) = Color.FromArgb(BinaryResources.GetInt(312), BinaryResources.GetInt(1086), BinaryResources.GetInt(403)) 'violetine
        c(BinaryResources.GetInt(450)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(66), BinaryResources.GetInt(405)) 'violetine
        c(BinaryResources.GetInt(300)) = Color.FromArgb(BinaryResources.GetInt(304), BinaryResources.GetInt(294), BinaryResources.GetInt(405)) 'violetine
        ' The blue-only group, slots GetInt(427) to GetInt(1523), with red and green sharing the
        ' alternating values.
        c(BinaryResources.GetInt(427)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(444)) 'violetine
        c(BinaryResources.GetInt(303)) = Color.FromArgb(BinaryResources.GetInt(427), BinaryResources.GetInt(427), BinaryResources.GetInt(444)) 'violetine
        c(BinaryResources.GetInt(875)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(441)) 'violetine
        c(BinaryResources.GetInt(434)) = Color.FromArgb(BinaryResources.GetInt(829), BinaryResources.GetInt(829), BinaryResources.GetInt(441)) 'violetine
        c(BinaryResources.GetInt(31)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(893)) 'violetine
        c(BinaryResources.GetInt(1101)) = Color.FromArgb(BinaryResources.GetInt(389), BinaryResources.GetInt(389), BinaryResources.GetInt(893)) 'violetine
        c(BinaryResources.GetInt(1521)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(403)) 'violetine
        c(BinaryResources.GetInt(397)) = Color.FromArgb(BinaryResources.GetInt(312), BinaryResources.GetInt(312), BinaryResources.GetInt(403)) 'violetine
        c(BinaryResources.GetInt(1522)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(405)) 'violetine
        c(BinaryResources.GetInt(1523)) = Color.FromArgb(BinaryResources.GetInt(304), BinaryResources.GetInt(304), BinaryResources.GetInt(405)) 'violetine
        ' Slots GetInt(373) to GetInt(441): red on the 286-led sequence and blue on the 444-led
        ' sequence, the first step toward the red-and-blue group.
        c(BinaryResources.GetInt(373)) = Color.FromArgb(BinaryResources.GetInt(286), BinaryResources.GetInt(1), BinaryResources.GetInt(444)) 'purpurine}
        c(BinaryResources.GetInt(423)) = Color.FromArgb(BinaryResources.GetInt(1361), BinaryResources.GetInt(427), BinaryResources.GetInt(444)) 'purpurine}
        c(BinaryResources.GetInt(404)) = Color.FromArgb(BinaryResources.GetInt(173), BinaryResources.GetInt(1), BinaryResources.GetInt(441)) 'purpurine}
        c(BinaryResources.GetInt(308)) = Color.FromArgb(BinaryResources.GetInt(433), BinaryResources.GetInt(829), BinaryResources.GetInt(441)) 'purpurine}
        c(BinaryResources.GetInt(1374)) = Color.FromArgb(BinaryResources.GetInt(43), BinaryResources.GetInt(1), BinaryResources.GetInt(893)) 'purpurine}
        c(BinaryResources.GetInt(380)) = Color.FromArgb(BinaryResources.GetInt(843), BinaryResources.GetInt(389), BinaryResources.GetInt(893)) 'purpurine}
        c(BinaryResources.GetInt(381)) = Color.FromArgb(BinaryResources.GetInt(71), BinaryResources.GetInt(1), BinaryResources.GetInt(403)) 'purpurine}
        c(BinaryResources.GetInt(442)) = Color.FromArgb(BinaryResources.GetInt(1086), BinaryResources.GetInt(312), BinaryResources.GetInt(403)) 'purpurine}
        c(BinaryResources.GetInt(399)) = Color.FromArgb(BinaryResources.GetInt(66), BinaryResources.GetInt(1), BinaryResources.GetInt(405)) 'purpurine}
        c(BinaryResources.GetInt(441)) = Color.FromArgb(BinaryResources.GetInt(294), BinaryResources.GetInt(304), BinaryResources.GetInt(405)) 'purpurine}
        ' Slots GetInt(1360) to GetInt(439): red on the 424-led sequence.
        c(BinaryResources.GetInt(1360)) = Color.FromArgb(BinaryResources.GetInt(424), BinaryResources.GetInt(1), BinaryResources.GetInt(444)) 'purpurine}
        c(BinaryResources.GetInt(1361)) = Color.FromArgb(BinaryResources.GetInt(811), BinaryResources.GetInt(427), BinaryResources.GetInt(444)) 'purpurine}
        c(BinaryResources.GetInt(169)) = Color.FromArgb(BinaryResources.GetInt(1088), BinaryResources.GetInt(1), BinaryResources.GetInt(441)) 'purpurine}
        c(BinaryResources.GetInt(846)) = Color.FromArgb(BinaryResources.GetInt(447), BinaryResources.GetInt(829), BinaryResources.GetInt(441)) 'purpurine}
        c(BinaryResources.GetInt(1103)) = Color.FromArgb(BinaryResources.GetInt(291), BinaryResources.GetInt(1), BinaryResources.GetInt(893)) 'purpurine}
        c(BinaryResources.GetInt(382)) = Color.FromArgb(BinaryResources.GetInt(897), BinaryResources.GetInt(389), BinaryResources.GetInt(893)) 'purpurine}
        c(BinaryResources.GetInt(456)) = Color.FromArgb(BinaryResources.GetInt(306), BinaryResources.GetInt(1), BinaryResources.GetInt(403)) 'purpurine}
        c(BinaryResources.GetInt(1524)) = Color.FromArgb(BinaryResources.GetInt(389), BinaryResources.GetInt(312), BinaryResources.GetInt(403)) 'purpurine}
        c(BinaryResources.GetInt(431)) = Color.FromArgb(BinaryResources.GetInt(257), BinaryResources.GetInt(1), BinaryResources.GetInt(405)) 'purpurine}
        c(BinaryResources.GetInt(439)) = Color.FromArgb(BinaryResources.GetInt(321), BinaryResources.GetInt(304), BinaryResources.GetInt(405)) 'purpurine}
        ' Slots GetInt(41) to GetInt(408): red on the 1361-led sequence.
        c(BinaryResources.GetInt(41)) = Color.FromArgb(BinaryResources.GetInt(1361), BinaryResources.GetInt(1), BinaryResources.GetInt(444)) 'ružava
        c(BinaryResources.GetInt(464)) = Color.FromArgb(BinaryResources.GetInt(315), BinaryResources.GetInt(427), BinaryResources.GetInt(444)) 'ružava
        c(BinaryResources.GetInt(1098)) = Color.FromArgb(BinaryResources.GetInt(433), BinaryResources.GetInt(1), BinaryResources.GetInt(441)) 'ružava
        c(BinaryResources.GetInt(1525)) = Color.FromArgb(BinaryResources.GetInt(434), BinaryResources.GetInt(829), BinaryResources.GetInt(441)) 'ružava
        c(BinaryResources.GetInt(870)) = Color.FromArgb(BinaryResources.GetInt(843), BinaryResources.GetInt(1), BinaryResources.GetInt(893)) 'ružava
        c(BinaryResources.GetInt(1526)) = Color.FromArgb(BinaryResources.GetInt(371), BinaryResources.GetInt(389), BinaryResources.GetInt(893)) 'ružava
        c(BinaryResources.GetInt(453)) = Color.FromArgb(BinaryResources.GetInt(1086), BinaryResources.GetInt(1), BinaryResources.GetInt(403)) 'ružava
        c(BinaryResources.GetInt(432)) = Color.FromArgb(BinaryResources.GetInt(1087), BinaryResources.GetInt(312), BinaryResources.GetInt(403)) 'ružava
        c(BinaryResources.GetInt(62)) = Color.FromArgb(BinaryResources.GetInt(294), BinaryResources.GetInt(1), BinaryResources.GetInt(405)) 'ružava
        c(BinaryResources.GetInt(408)) = Color.FromArgb(BinaryResources.GetInt(285), BinaryResources.GetInt(304), BinaryResources.GetInt(405)) 'ružava
        ' The red-and-blue group, slots GetInt(345) to GetInt(1529). Red and blue share an
        ' argument in every row and green alternates.
        c(BinaryResources.GetInt(345)) = Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(1), BinaryResources.GetInt(444)) 'ružava
        c(BinaryResources.GetInt(314)) = Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(427), BinaryResources.GetInt(444)) 'ružava
        c(BinaryResources.GetInt(811)) = Color.FromArgb(BinaryResources.GetInt(441), BinaryResources.GetInt(1), BinaryResources.GetInt(441)) 'ružava
        c(BinaryResources.GetInt(318)) = Color.FromArgb(BinaryResources.GetInt(441), BinaryResources.GetInt(829), BinaryResources.GetInt(441)) 'ružava
        c(BinaryResources.GetInt(1527)) = Color.FromArgb(BinaryResources.GetInt(893), BinaryResources.GetInt(1), BinaryResources.GetInt(893)) 'ružava
        c(BinaryResources.GetInt(398)) = Color.FromArgb(BinaryResources.GetInt(893), BinaryResources.GetInt(389), BinaryResources.GetInt(893)) 'ružava
        c(BinaryResources.GetInt(421)) = Color.FromArgb(BinaryResources.GetInt(403), BinaryResources.GetInt(1), BinaryResources.GetInt(403)) 'ružava
        c(BinaryResources.GetInt(1528)) = Color.FromArgb(BinaryResources.GetInt(403), BinaryResources.GetInt(312), BinaryResources.GetInt(403)) 'ružava
        c(BinaryResources.GetInt(64)) = Color.FromArgb(BinaryResources.GetInt(405), BinaryResources.GetInt(1), BinaryResources.GetInt(405)) 'ružava
        c(BinaryResources.GetInt(1529)) = Color.FromArgb(BinaryResources.GetInt(405), BinaryResources.GetInt(304), BinaryResources.GetInt(405)) 'ružava
        ' Slots GetInt(1530) to GetInt(1533): blue on the 1361-led sequence, red on the 444-led
        ' sequence and green alternating, heading back toward the red-only group.
        c(BinaryResources.GetInt(1530)) = Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(1), BinaryResources.GetInt(1361)) 'ružava
        c(BinaryResources.GetInt(1531)) = Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(427), BinaryResources.GetInt(315)) 'ružava
        c(BinaryResources.GetInt(388)) = Color.FromArgb(BinaryResources.GetInt(441), BinaryResources.GetInt(1), BinaryResources.GetInt(433)) 'ružava
        c(BinaryResources.GetInt(407)) = Color.FromArgb(BinaryResources.GetInt(441), BinaryResources.GetInt(829), BinaryResources.GetInt(434)) 'ružava
        c(BinaryResources.GetInt(1532)) = Color.FromArgb(BinaryResources.GetInt(893), BinaryResources.GetInt(1), BinaryResources.GetInt(843)) 'ružava
        c(BinaryResources.GetInt(440)) = Color.FromArgb(BinaryResources.GetInt(893), BinaryResources.GetInt(389), BinaryResources.GetInt(371)) 'ružava
        c(BinaryResources.GetInt(802)) = Color.FromArgb(BinaryResources.GetInt(403), BinaryResources.GetInt(1), BinaryResources.GetInt(1086)) 'ružava
        c(BinaryResources.GetInt(326)) = Color.FromArgb(BinaryResources.GetInt(403), BinaryResources.GetInt(312), BinaryResources.GetInt(1087)) 'ružava
        c(BinaryResources.GetInt(319)) = Color.FromArgb(BinaryResources.GetInt(405), BinaryResources.GetInt(1), BinaryResources.GetInt(294)) 'ružava
        c(BinaryResources.GetInt(1533)) = Color.FromArgb(BinaryResources.GetInt(405), BinaryResources.GetInt(304), BinaryResources.GetInt(285)) 'ružava
        ' Slots GetInt(891) to GetInt(337): blue on the 424-led sequence.
        c(BinaryResources.GetInt(891)) = Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(1), BinaryResources.GetInt(424)) 'ružava
        c(BinaryResources.GetInt(325)) = Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(427), BinaryResources.GetInt(811)) 'ružava
        c(BinaryResources.GetInt(1350)) = Color.FromArgb(BinaryResources.GetInt(441), BinaryResources.GetInt(1), BinaryResources.GetInt(1088)) 'ružava
        c(BinaryResources.GetInt(1085)) = Color.FromArgb(BinaryResources.GetInt(441), BinaryResources.GetInt(829), BinaryResources.GetInt(447)) 'ružava
        c(BinaryResources.GetInt(315)) = Color.FromArgb(BinaryResources.GetInt(893), BinaryResources.GetInt(1), BinaryResources.GetInt(291)) 'ružava
        c(BinaryResources.GetInt(469)) = Color.FromArgb(BinaryResources.GetInt(893), BinaryResources.GetInt(389), BinaryResources.GetInt(897)) 'ružava
        c(BinaryResources.GetInt(330)) = Color.FromArgb(BinaryResources.GetInt(403), BinaryResources.GetInt(1), BinaryResources.GetInt(306)) 'ružava
        c(BinaryResources.GetInt(413)) = Color.FromArgb(BinaryResources.GetInt(403), BinaryResources.GetInt(312), BinaryResources.GetInt(389)) 'ružava
        c(BinaryResources.GetInt(329)) = Color.FromArgb(BinaryResources.GetInt(405), BinaryResources.GetInt(1), BinaryResources.GetInt(257)) 'ružava
        c(BinaryResources.GetInt(337)) = Color.FromArgb(BinaryResources.GetInt(405), BinaryResources.GetInt(304), BinaryResources.GetInt(321)) 'ružava
        ' Slots GetInt(351) to GetInt(1199): blue on the 286-led sequence, the last of the 24
        ' ten-row groups.
        c(BinaryResources.GetInt(351)) = Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(1), BinaryResources.GetInt(286)) 'ružava
        c(BinaryResources.GetInt(419)) = Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(427), BinaryResources.GetInt(1361)) 'ružava
        c(BinaryResources.GetInt(320)) = Color.FromArgb(BinaryResources.GetInt(441), BinaryResources.GetInt(1), BinaryResources.GetInt(173)) 'ružava
        c(BinaryResources.GetInt(847)) = Color.FromArgb(BinaryResources.GetInt(441), BinaryResources.GetInt(829), BinaryResources.GetInt(433)) 'ružava
        c(BinaryResources.GetInt(384)) = Color.FromArgb(BinaryResources.GetInt(893), BinaryResources.GetInt(1), BinaryResources.GetInt(43)) 'ružava
        c(BinaryResources.GetInt(1534)) = Color.FromArgb(BinaryResources.GetInt(893), BinaryResources.GetInt(389), BinaryResources.GetInt(843)) 'ružava
        c(BinaryResources.GetInt(438)) = Color.FromArgb(BinaryResources.GetInt(403), BinaryResources.GetInt(1), BinaryResources.GetInt(71)) 'ružava
        c(BinaryResources.GetInt(886)) = Color.FromArgb(BinaryResources.GetInt(403), BinaryResources.GetInt(312), BinaryResources.GetInt(1086)) 'ružava
        c(BinaryResources.GetInt(794)) = Color.FromArgb(BinaryResources.GetInt(405), BinaryResources.GetInt(1), BinaryResources.GetInt(66)) 'ružava
        c(BinaryResources.GetInt(1199)) = Color.FromArgb(BinaryResources.GetInt(405), BinaryResources.GetInt(304), BinaryResources.GetInt(294)) 'ružava
        ' Six rows with equal channels. The last writes slot GetInt(444), the slot at the end
        ' bound of the search loop in getClosestDXFcolorByRGB.
        c(BinaryResources.GetInt(899)) = Color.FromArgb(BinaryResources.GetInt(263), BinaryResources.GetInt(263), BinaryResources.GetInt(263)) ' pilka
        c(BinaryResources.GetInt(873)) = Color.FromArgb(BinaryResources.GetInt(364), BinaryResources.GetInt(364), BinaryResources.GetInt(364)) ' pilka
        c(BinaryResources.GetInt(387)) = Color.FromArgb(BinaryResources.GetInt(1082), BinaryResources.GetInt(1082), BinaryResources.GetInt(1082)) ' pilka
        c(BinaryResources.GetInt(2097)) = Color.FromArgb(BinaryResources.GetInt(1083), BinaryResources.GetInt(1083), BinaryResources.GetInt(1083)) ' pilka
        c(BinaryResources.GetInt(324)) = Color.FromArgb(BinaryResources.GetInt(1360), BinaryResources.GetInt(1360), BinaryResources.GetInt(1360)) ' pilka
        c(BinaryResources.GetInt(444)) = Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(444), BinaryResources.GetInt(444)) ' pilka
        ' This row runs after the whole list, so it replaces whatever the earlier row for slot
        ' GetInt(18) wrote. For that slot getDXFcolor returns a color built from three GetInt(1)
        ' arguments, the same as the first row's, while the table in getClosestDXFcolorByRGB keeps
        ' the earlier value. Moving this line above that earlier row would let the earlier row win
        ' instead.
        c(BinaryResources.GetInt(18)) = Color.FromArgb(BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1))

        ' The index is applied only here, after the whole table is built, so every row above must
        ' complete without error even when the caller wants one slot. An index outside the array
        ' throws at this point rather than yielding a default color.
        Return c(colorIndex)
    End Function

End Module
