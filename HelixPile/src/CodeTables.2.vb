Partial Module CodeTables
    ''' <summary>
    ''' Replaces r with a fresh array of default helical anchor entries, then converts each one when
    ''' u selects another unit system. The array length and every slot index come from
    ''' BinaryResources integers, and most section and plate values from BinaryResources doubles. An
    ''' entry's position in r therefore follows those lookups, not the order of the blocks below.
    ''' Because r is ByRef and is redimensioned without Preserve, whatever the caller passed in is
    ''' discarded. CountryLookup.Project3D and its GeneralInfo must already be set, since later
    ''' entries read rounding digits from them.
    ''' </summary>
    Friend Sub SetDefault_HelicalAnchors(ByRef r() As MOD_Helical.Helical_Anchor, ByVal u As Integer)

        ' The array length comes from a resource integer. Every slot index read below must be less
        ' than this length, or the assignment throws IndexOutOfRangeException. Any slot that no
        ' block fills stays Nothing.
        ReDim r(BinaryResources.GetInt(14) - 1)

        ' Both i and ii serve as slot indexes for the entries, and each is recomputed before use.
        ' Later, ii is reused to hold the unit-conversion loop's upper bound.
        Dim i, ii As Integer
        '1- HX-5
        ii = BinaryResources.GetInt(1) : r(ii) = New MOD_Helical.Helical_Anchor : With r(ii)
            ' Entries 1 to 4 store every section value (A, I, Sxx, Zxx, r, J, Ty, Tplastic) as a
            ' fixed resource value rather than computing it. Editing Dp or Tp in these blocks
            ' therefore leaves the other properties unchanged.
            .Name = "HX-5"
            .MAN = "Example Anchors Ltd."
            .WEB = "www.anchors.example"
            .TEL = "+1-555-0100"
            ' Entries 1 to 4 take Fy from GetDouble(98) and Fu from GetDouble(324). Entries 5 to
            ' 18 use GetDouble(317) for Fy with the same Fu resource.
            .Dp = BinaryResources.GetDouble(4069) : .Tp = BinaryResources.GetDouble(1592) : .A = BinaryResources.GetDouble(4070) : .Fy = BinaryResources.GetDouble(98) : .Fu = BinaryResources.GetDouble(324) : .I = BinaryResources.GetDouble(4071) : .Sxx = BinaryResources.GetDouble(199) : .Zxx = BinaryResources.GetDouble(4072) : .r = BinaryResources.GetDouble(4073) : .J = BinaryResources.GetDouble(4074)
            .Ty = BinaryResources.GetDouble(4075) : .Tplastic = BinaryResources.GetDouble(4076) : .Qshaft = BinaryResources.GetDouble(4077)
            ' Each anchor gets a MyPlates array whose upper bound is a resource integer minus one.
            ' Only the slot at GetInt(1) is created on the next line, so any other slot in
            ' MyPlates stays Nothing here.
            ReDim .MyPlates(BinaryResources.GetInt(0) - 1)
            .MyPlates(BinaryResources.GetInt(1)) = New MOD_Helical.Helical_Plate
            ' UseDifferentPlates comes from comparing a resource integer with zero. Its value is
            ' fixed by the resource table, not by how many plates are created.
            .UseDifferentPlates = BinaryResources.GetInt(1) <> 0
            ' This With targets the single plate created two lines up. That creation must stay
            ' ahead of it, or these member assignments would hit Nothing.
            With .MyPlates(BinaryResources.GetInt(1))
                ' S is GetDouble(43) × Dh / GetDouble(95), and Dh was just set to GetDouble(95) on
                ' this line. S therefore equals GetDouble(43) apart from floating-point rounding.
                ' Changing Dh alone rescales S in proportion; for example, doubling Dh doubles S.
                .Dh = BinaryResources.GetDouble(95) : .Th = BinaryResources.GetDouble(491) : .AhelixEffective = BinaryResources.GetDouble(4073) : .Qs = BinaryResources.GetDouble(2204) : .QsAll = BinaryResources.GetDouble(4077) : .S = BinaryResources.GetDouble(43) * .Dh / BinaryResources.GetDouble(95)
            End With
            ' For entries 1 to 4, kT and TorqueRating are stored as given. They do not feed Ty or
            ' Tplastic, which were read directly from resources earlier in the block.
            .kT = BinaryResources.GetDouble(85) : .TorqueRating = BinaryResources.GetDouble(15)
        End With

        '2- HX-6
        ii = BinaryResources.GetInt(0) : r(ii) = New MOD_Helical.Helical_Anchor : With r(ii)
            .Name = "HX-6"
            .MAN = "Example Anchors Ltd."
            .WEB = "www.anchors.example"
            .TEL = "+1-555-0100"
            ' Entry 2 shares several resources with entry 1: Fy, Fu, and TorqueRating
            ' GetDouble(15). Qshaft GetDouble(4077) is shared by all of entries 1 to 4. Editing
            ' one of those resource values moves every entry that reads it.
            .Dp = BinaryResources.GetDouble(2513) : .Tp = BinaryResources.GetDouble(919) : .A = BinaryResources.GetDouble(4078) : .Fy = BinaryResources.GetDouble(98) : .Fu = BinaryResources.GetDouble(324) : .I = BinaryResources.GetDouble(4079) : .Sxx = BinaryResources.GetDouble(4080) : .Zxx = BinaryResources.GetDouble(4081) : .r = BinaryResources.GetDouble(4082) : .J = BinaryResources.GetDouble(4083)
            .Ty = BinaryResources.GetDouble(3153) : .Tplastic = BinaryResources.GetDouble(864) : .Qshaft = BinaryResources.GetDouble(4077)
            ReDim .MyPlates(BinaryResources.GetInt(0) - 1)
            .MyPlates(BinaryResources.GetInt(1)) = New MOD_Helical.Helical_Plate
            .UseDifferentPlates = BinaryResources.GetInt(1) <> 0
            With .MyPlates(BinaryResources.GetInt(1))
                ' This plate uses Th GetDouble(17) with the AhelixEffective, Qs and QsAll
                ' resources that every plate in entries 5 to 18 also uses. Those plates therefore
                ' carry identical data.
                .Dh = BinaryResources.GetDouble(95) : .Th = BinaryResources.GetDouble(17) : .AhelixEffective = BinaryResources.GetDouble(961) : .Qs = BinaryResources.GetDouble(3406) : .QsAll = BinaryResources.GetDouble(244) : .S = BinaryResources.GetDouble(43) * .Dh / BinaryResources.GetDouble(95)
            End With
            .kT = BinaryResources.GetDouble(690) : .TorqueRating = BinaryResources.GetDouble(15)
        End With

        '3- HX-8
        i = BinaryResources.GetInt(3) : r(i) = New MOD_Helical.Helical_Anchor : With r(i)
            ' Entries 3 and 4 index r through i rather than ii. The choice makes no difference,
            ' because the slot index is reassigned right before each New.
            .Name = "HX-8"
            .MAN = "Example Anchors Ltd."
            .WEB = "www.anchors.example"
            .TEL = "+1-555-0100"
            ' Entry 3's Ty and Tplastic are again fixed resource values. Nothing here links them
            ' to the TorqueRating or kT set at the end of the block.
            .Dp = BinaryResources.GetDouble(315) : .Tp = BinaryResources.GetDouble(4084) : .A = BinaryResources.GetDouble(4085) : .Fy = BinaryResources.GetDouble(98) : .Fu = BinaryResources.GetDouble(324) : .I = BinaryResources.GetDouble(4086) : .Sxx = BinaryResources.GetDouble(4087) : .Zxx = BinaryResources.GetDouble(4088) : .r = BinaryResources.GetDouble(4089) : .J = BinaryResources.GetDouble(4090)
            .Ty = BinaryResources.GetDouble(219) : .Tplastic = BinaryResources.GetDouble(1022) : .Qshaft = BinaryResources.GetDouble(4077)
            ReDim .MyPlates(BinaryResources.GetInt(0) - 1)
            .MyPlates(BinaryResources.GetInt(1)) = New MOD_Helical.Helical_Plate
            .UseDifferentPlates = BinaryResources.GetInt(1) <> 0
            With .MyPlates(BinaryResources.GetInt(1))
                .Dh = BinaryResources.GetDouble(95) : .Th = BinaryResources.GetDouble(17) : .AhelixEffective = BinaryResources.GetDouble(4091) : .Qs = BinaryResources.GetDouble(4092) : .QsAll = BinaryResources.GetDouble(4093) : .S = BinaryResources.GetDouble(43) * .Dh / BinaryResources.GetDouble(95)
            End With
            .kT = BinaryResources.GetDouble(93) : .TorqueRating = BinaryResources.GetDouble(95)
        End With


        '4- HX-10
        i = BinaryResources.GetInt(2) : r(i) = New MOD_Helical.Helical_Anchor : With r(i)
            .Name = "HX-10"
            .MAN = "Example Anchors Ltd."
            .WEB = "www.anchors.example"
            .TEL = "+1-555-0100"
            .Dp = BinaryResources.GetDouble(503) : .Tp = BinaryResources.GetDouble(4094) : .A = BinaryResources.GetDouble(4095) : .Fy = BinaryResources.GetDouble(98) : .Fu = BinaryResources.GetDouble(324) : .I = BinaryResources.GetDouble(4096) : .Sxx = BinaryResources.GetDouble(4097) : .Zxx = BinaryResources.GetDouble(4098) : .r = BinaryResources.GetDouble(4099) : .J = BinaryResources.GetDouble(4100)
            .Ty = BinaryResources.GetDouble(113) : .Tplastic = BinaryResources.GetDouble(4101)
            ReDim .MyPlates(BinaryResources.GetInt(0) - 1)
            .MyPlates(BinaryResources.GetInt(1)) = New MOD_Helical.Helical_Plate
            .UseDifferentPlates = BinaryResources.GetInt(1) <> 0
            ' Entry 4 sets Qshaft after the plate array is created instead of on the line with Ty.
            ' The plate assignments do not read Qshaft, so this order changes nothing.
            .Qshaft = BinaryResources.GetDouble(4077)
            With .MyPlates(BinaryResources.GetInt(1))
                .Dh = BinaryResources.GetDouble(95) : .Th = BinaryResources.GetDouble(17) : .AhelixEffective = BinaryResources.GetDouble(4102) : .Qs = BinaryResources.GetDouble(4103) : .QsAll = BinaryResources.GetDouble(4104) : .S = BinaryResources.GetDouble(43) * .Dh / BinaryResources.GetDouble(95)
            End With

            ' Entry 4 takes TorqueRating from GetDouble(326), unlike the GetDouble(15) used by
            ' entries 1 and 2.
            .kT = BinaryResources.GetDouble(93) : .TorqueRating = BinaryResources.GetDouble(326)
        End With


        '5- HX-3/4
        i = BinaryResources.GetInt(15) : r(i) = New MOD_Helical.Helical_Anchor : With r(i)
            .Name = "HX-3/4"
            .MAN = "EAL"
            .WEB = "WWW.ANCHORS.EXAMPLE"
            .TEL = "15550100"
            ' From entry 5 on, the section values are computed from Dp and Tp instead of stored.
            ' Changing Dp or Tp here updates A, I, Sxx, Zxx, r and J together.
            .Dp = BinaryResources.GetDouble(43) : .Tp = BinaryResources.GetDouble(467)
            .A = BinaryResources.GetDouble(231) * (.Dp ^ BinaryResources.GetDouble(11) - (.Dp - BinaryResources.GetDouble(11) * .Tp) ^ BinaryResources.GetDouble(11)) : .kT = BinaryResources.GetDouble(93) : .Fy = BinaryResources.GetDouble(317) : .Fu = BinaryResources.GetDouble(324) : .I = StrutFunctions.PipeI(.Dp, .Tp, CountryLookup.Project3D.GeneralInfo.InertiaDigits) : .Sxx = StrutFunctions.PipeSxx(.Dp, .Tp, CountryLookup.Project3D.GeneralInfo.ModulusDigits) : .Zxx = StrutFunctions.PipeZ(.Dp, .Tp, CountryLookup.Project3D.GeneralInfo.ModulusDigits) : .r = Math.Round(Math.Sqrt(.I / .A), CountryLookup.Project3D.GeneralInfo.RadiusDigits)
            ' Entry 5 reads Ty directly from a resource, then derives Tplastic as Ty ×
            ' GetDouble(324) / GetDouble(317). Those are the resources assigned to Fu and Fy
            ' above, so Tplastic is Ty scaled by Fu/Fy and rounded to GetInt(0) digits. For
            ' instance, a Fu/Fy ratio of 1.25 would make Tplastic 1.25 × Ty before rounding.
            .J = StrutFunctions.PipeJ(.Dp, .Tp, CountryLookup.Project3D.GeneralInfo.TorsionDigits) : .Ty = BinaryResources.GetDouble(135) : .Tplastic = Math.Round(.Ty * BinaryResources.GetDouble(324) / BinaryResources.GetDouble(317), BinaryResources.GetInt(0))
            ' This Qshaft, like every Qshaft set in these blocks, is overwritten with A × Fy by
            ' the loop after the last entry, for each slot that loop visits.
            .Qshaft = BinaryResources.GetDouble(89)
            ReDim .MyPlates(BinaryResources.GetInt(0) - 1)
            .MyPlates(BinaryResources.GetInt(1)) = New MOD_Helical.Helical_Plate
            .UseDifferentPlates = BinaryResources.GetInt(1) <> 0
            With .MyPlates(BinaryResources.GetInt(1))
                .Dh = BinaryResources.GetDouble(95) : .Th = BinaryResources.GetDouble(17) : .AhelixEffective = BinaryResources.GetDouble(961) : .Qs = BinaryResources.GetDouble(3406) : .QsAll = BinaryResources.GetDouble(244) : .S = BinaryResources.GetDouble(43) * .Dh / BinaryResources.GetDouble(95)
            End With
            ' In entry 5, TorqueRating is set last and is not used for Ty. Entries 6 to 18 instead
            ' derive Ty from it.
            .TorqueRating = BinaryResources.GetDouble(15)
        End With

        '6- HX-3
        i = BinaryResources.GetInt(16) : r(i) = New MOD_Helical.Helical_Anchor : With r(i)
            .Name = "HX-3"
            .MAN = "EAL"
            .WEB = "WWW.ANCHORS.EXAMPLE"
            .TEL = "15550100"
            ' Entry 6 keeps entry 5's Dp, Tp, Qshaft and kT resources, so its A, I, Sxx, Zxx, r
            ' and J equal entry 5's. Only the torque values differ.
            .Dp = BinaryResources.GetDouble(43) : .Tp = BinaryResources.GetDouble(467) : .Qshaft = BinaryResources.GetDouble(89)
            ' From entry 6 on, TorqueRating and kT are assigned on this line before the next line
            ' reads them to compute Ty. Moving either assignment below that line would compute Ty
            ' from whatever a new Helical_Anchor holds.
            .A = BinaryResources.GetDouble(231) * (.Dp ^ BinaryResources.GetDouble(11) - (.Dp - BinaryResources.GetDouble(11) * .Tp) ^ BinaryResources.GetDouble(11)) : .kT = BinaryResources.GetDouble(93) : .TorqueRating = BinaryResources.GetDouble(92) : .Fy = BinaryResources.GetDouble(317) : .Fu = BinaryResources.GetDouble(324) : .I = StrutFunctions.PipeI(.Dp, .Tp, CountryLookup.Project3D.GeneralInfo.InertiaDigits) : .Sxx = StrutFunctions.PipeSxx(.Dp, .Tp, CountryLookup.Project3D.GeneralInfo.ModulusDigits) : .Zxx = StrutFunctions.PipeZ(.Dp, .Tp, CountryLookup.Project3D.GeneralInfo.ModulusDigits) : .r = Math.Round(Math.Sqrt(.I / .A), CountryLookup.Project3D.GeneralInfo.RadiusDigits)
            ' Ty is TorqueRating × kT rounded to GetInt(1) digits; for example, a TorqueRating of
            ' 5000 with kT 10 gives 50000 before rounding. Tplastic then scales that Ty by the
            ' Fu/Fy resource ratio, as in entry 5.
            .J = StrutFunctions.PipeJ(.Dp, .Tp, CountryLookup.Project3D.GeneralInfo.TorsionDigits) : .Ty = Math.Round(.TorqueRating * .kT, BinaryResources.GetInt(1)) : .Tplastic = Math.Round(.Ty * BinaryResources.GetDouble(324) / BinaryResources.GetDouble(317), BinaryResources.GetInt(0))
            ReDim .MyPlates(BinaryResources.GetInt(0) - 1)
            .MyPlates(BinaryResources.GetInt(1)) = New MOD_Helical.Helical_Plate
            .UseDifferentPlates = BinaryResources.GetInt(1) <> 0
            With .MyPlates(BinaryResources.GetInt(1))
                .Dh = BinaryResources.GetDouble(95) : .Th = BinaryResources.GetDouble(17) : .AhelixEffective = BinaryResources.GetDouble(961) : .Qs = BinaryResources.GetDouble(3406) : .QsAll = BinaryResources.GetDouble(244) : .S = BinaryResources.GetDouble(43) * .Dh / BinaryResources.GetDouble(95)
            End With

        End With

        '7- HX-2
        i = BinaryResources.GetInt(17) : r(i) = New MOD_Helical.Helical_Anchor : With r(i)
            .Name = "HX-2"
            .MAN = "EAL"
            .WEB = "WWW.ANCHORS.EXAMPLE"
            .TEL = "15550100"
            ' Entries 7 and 8 share the Dp, Tp, Qshaft and kT resources and differ only in
            ' TorqueRating. Their section values come out identical, and only Ty and Tplastic
            ' differ.
            .Dp = BinaryResources.GetDouble(43) : .Tp = BinaryResources.GetDouble(1) : .Qshaft = BinaryResources.GetDouble(4105)

            .A = BinaryResources.GetDouble(231) * (.Dp ^ BinaryResources.GetDouble(11) - (.Dp - BinaryResources.GetDouble(11) * .Tp) ^ BinaryResources.GetDouble(11)) : .kT = BinaryResources.GetDouble(93) : .TorqueRating = BinaryResources.GetDouble(4106) : .Fy = BinaryResources.GetDouble(317) : .Fu = BinaryResources.GetDouble(324)
            ' I, Sxx, Zxx, r and J are rounded with the project's digit settings as they are when
            ' this runs. The results are stored on the anchor, so later changes to those settings
            ' do not touch anchors already built.
            .I = StrutFunctions.PipeI(.Dp, .Tp, CountryLookup.Project3D.GeneralInfo.InertiaDigits) : .Sxx = StrutFunctions.PipeSxx(.Dp, .Tp, CountryLookup.Project3D.GeneralInfo.ModulusDigits) : .Zxx = StrutFunctions.PipeZ(.Dp, .Tp, CountryLookup.Project3D.GeneralInfo.ModulusDigits) : .r = Math.Round(Math.Sqrt(.I / .A), CountryLookup.Project3D.GeneralInfo.RadiusDigits)
            .J = StrutFunctions.PipeJ(.Dp, .Tp, CountryLookup.Project3D.GeneralInfo.TorsionDigits) : .Ty = Math.Round(.TorqueRating * .kT, BinaryResources.GetInt(1)) : .Tplastic = Math.Round(.Ty * BinaryResources.GetDouble(324) / BinaryResources.GetDouble(317), BinaryResources.GetInt(0))
            ReDim .MyPlates(BinaryResources.GetInt(0) - 1)
            .MyPlates(BinaryResources.GetInt(1)) = New MOD_Helical.Helical_Plate
            .UseDifferentPlates = BinaryResources.GetInt(1) <> 0
            With .MyPlates(BinaryResources.GetInt(1))
                .Dh = BinaryResources.GetDouble(95) : .Th = BinaryResources.GetDouble(17) : .AhelixEffective = BinaryResources.GetDouble(961) : .Qs = BinaryResources.GetDouble(3406) : .QsAll = BinaryResources.GetDouble(244) : .S = BinaryResources.GetDouble(43) * .Dh / BinaryResources.GetDouble(95)
            End With

        End With

        '8- HX-1.5
        i = BinaryResources.GetInt(18) : r(i) = New MOD_Helical.Helical_Anchor : With r(i)
            .Name = "HX-1.5"
            .MAN = "EAL"
            .WEB = "WWW.ANCHORS.EXAMPLE"
            .TEL = "15550100"
            .Dp = BinaryResources.GetDouble(43) : .Tp = BinaryResources.GetDouble(1)
            .Qshaft = BinaryResources.GetDouble(4105)
            .A = BinaryResources.GetDouble(231) * (.Dp ^ BinaryResources.GetDouble(11) - (.Dp - BinaryResources.GetDouble(11) * .Tp) ^ BinaryResources.GetDouble(11)) : .kT = BinaryResources.GetDouble(93) : .TorqueRating = BinaryResources.GetDouble(1657) : .Fy = BinaryResources.GetDouble(317) : .Fu = BinaryResources.GetDouble(324)
            .I = StrutFunctions.PipeI(.Dp, .Tp, CountryLookup.Project3D.GeneralInfo.InertiaDigits) : .Sxx = StrutFunctions.PipeSxx(.Dp, .Tp, CountryLookup.Project3D.GeneralInfo.ModulusDigits) : .Zxx = StrutFunctions.PipeZ(.Dp, .Tp, CountryLookup.Project3D.GeneralInfo.ModulusDigits) : .r = Math.Round(Math.Sqrt(.I / .A), CountryLookup.Project3D.GeneralInfo.RadiusDigits)
            .J = StrutFunctions.PipeJ(.Dp, .Tp, CountryLookup.Project3D.GeneralInfo.TorsionDigits) : .Ty = Math.Round(.TorqueRating * .kT, BinaryResources.GetInt(1)) : .Tplastic = Math.Round(.Ty * BinaryResources.GetDouble(324) / BinaryResources.GetDouble(317), BinaryResources.GetInt(0))
            ReDim .MyPlates(BinaryResources.GetInt(0) - 1)
            .MyPlates(BinaryResources.GetInt(1)) = New MOD_Helical.Helical_Plate
            .UseDifferentPlates = BinaryResources.GetInt(1) <> 0
            With .MyPlates(BinaryResources.GetInt(1))
                .Dh = BinaryResources.GetDouble(95) : .Th = BinaryResources.GetDouble(17) : .AhelixEffective = BinaryResources.GetDouble(961) : .Qs = BinaryResources.GetDouble(3406) : .QsAll = BinaryResources.GetDouble(244) : .S = BinaryResources.GetDouble(43) * .Dh / BinaryResources.GetDouble(95)
            End With
        End With

        '9- HX-1
        i = BinaryResources.GetInt(19) : r(i) = New MOD_Helical.Helical_Anchor : With r(i)
            .Name = "HX-1"
            .MAN = "EAL"
            .WEB = "WWW.ANCHORS.EXAMPLE"
            .TEL = "15550100"
            ' Entries 9 to 12 use GetDouble(15) for Dp and GetDouble(445) for kT. Each pair (9–10
            ' and 11–12) also shares Tp and Qshaft, so within a pair only TorqueRating differs,
            ' and with it Ty and Tplastic.
            .Dp = BinaryResources.GetDouble(15) : .Tp = BinaryResources.GetDouble(1)
            .Qshaft = BinaryResources.GetDouble(3534)
            .A = BinaryResources.GetDouble(231) * (.Dp ^ BinaryResources.GetDouble(11) - (.Dp - BinaryResources.GetDouble(11) * .Tp) ^ BinaryResources.GetDouble(11)) : .kT = BinaryResources.GetDouble(445) : .TorqueRating = BinaryResources.GetDouble(306) : .Fy = BinaryResources.GetDouble(317) : .Fu = BinaryResources.GetDouble(324)
            .I = StrutFunctions.PipeI(.Dp, .Tp, CountryLookup.Project3D.GeneralInfo.InertiaDigits) : .Sxx = StrutFunctions.PipeSxx(.Dp, .Tp, CountryLookup.Project3D.GeneralInfo.ModulusDigits) : .Zxx = StrutFunctions.PipeZ(.Dp, .Tp, CountryLookup.Project3D.GeneralInfo.ModulusDigits) : .r = Math.Round(Math.Sqrt(.I / .A), CountryLookup.Project3D.GeneralInfo.RadiusDigits)
            .J = StrutFunctions.PipeJ(.Dp, .Tp, CountryLookup.Project3D.GeneralInfo.TorsionDigits) : .Ty = Math.Round(.TorqueRating * .kT, BinaryResources.GetInt(1)) : .Tplastic = Math.Round(.Ty * BinaryResources.GetDouble(324) / BinaryResources.GetDouble(317), BinaryResources.GetInt(0))
            ReDim .MyPlates(BinaryResources.GetInt(0) - 1)
            .MyPlates(BinaryResources.GetInt(1)) = New MOD_Helical.Helical_Plate
            .UseDifferentPlates = BinaryResources.GetInt(1) <> 0
            With .MyPlates(BinaryResources.GetInt(1))
                .Dh = BinaryResources.GetDouble(95) : .Th = BinaryResources.GetDouble(17) : .AhelixEffective = BinaryResources.GetDouble(961) : .Qs = BinaryResources.GetDouble(3406) : .QsAll = BinaryResources.GetDouble(244) : .S = BinaryResources.GetDouble(43) * .Dh / BinaryResources.GetDouble(95)
            End With
        End With
        '10- HX-1.75
        i = BinaryResources.GetInt(20) : r(i) = New MOD_Helical.Helical_Anchor : With r(i)
            ' Entry 10 has the same geometry and kT resources as entry 9; only the TorqueRating
            ' resource changes.
            .Name = "HX-1.75"
            .MAN = "EAL"
            .WEB = "WWW.ANCHORS.EXAMPLE"
            .TEL = "15550100"
            .Dp = BinaryResources.GetDouble(15) : .Tp = BinaryResources.GetDouble(1)
            .Qshaft = BinaryResources.GetDouble(3534)
            .A = BinaryResources.GetDouble(231) * (.Dp ^ BinaryResources.GetDouble(11) - (.Dp - BinaryResources.GetDouble(11) * .Tp) ^ BinaryResources.GetDouble(11)) : .kT = BinaryResources.GetDouble(445) : .TorqueRating = BinaryResources.GetDouble(367) : .Fy = BinaryResources.GetDouble(317) : .Fu = BinaryResources.GetDouble(324)
            .I = StrutFunctions.PipeI(.Dp, .Tp, CountryLookup.Project3D.GeneralInfo.InertiaDigits) : .Sxx = StrutFunctions.PipeSxx(.Dp, .Tp, CountryLookup.Project3D.GeneralInfo.ModulusDigits) : .Zxx = StrutFunctions.PipeZ(.Dp, .Tp, CountryLookup.Project3D.GeneralInfo.ModulusDigits) : .r = Math.Round(Math.Sqrt(.I / .A), CountryLookup.Project3D.GeneralInfo.RadiusDigits)
            .J = StrutFunctions.PipeJ(.Dp, .Tp, CountryLookup.Project3D.GeneralInfo.TorsionDigits) : .Ty = Math.Round(.TorqueRating * .kT, BinaryResources.GetInt(1)) : .Tplastic = Math.Round(.Ty * BinaryResources.GetDouble(324) / BinaryResources.GetDouble(317), BinaryResources.GetInt(0))
            ReDim .MyPlates(BinaryResources.GetInt(0) - 1)
            .MyPlates(BinaryResources.GetInt(1)) = New MOD_Helical.Helical_Plate
            .UseDifferentPlates = BinaryResources.GetInt(1) <> 0
            With .MyPlates(BinaryResources.GetInt(1))
                .Dh = BinaryResources.GetDouble(95) : .Th = BinaryResources.GetDouble(17) : .AhelixEffective = BinaryResources.GetDouble(961) : .Qs = BinaryResources.GetDouble(3406) : .QsAll = BinaryResources.GetDouble(244) : .S = BinaryResources.GetDouble(43) * .Dh / BinaryResources.GetDouble(95)
            End With
        End With

        '11- HX-2.5
        i = BinaryResources.GetInt(21) : r(i) = New MOD_Helical.Helical_Anchor : With r(i)
            .Name = "HX-2.5"
            .MAN = "EAL"
            .WEB = "WWW.ANCHORS.EXAMPLE"
            .TEL = "15550100"
            ' Entry 11 switches Tp to GetDouble(146). Even though Dp is unchanged, this changes A,
            ' I, Sxx, Zxx, r and J relative to entries 9 and 10.
            .Dp = BinaryResources.GetDouble(15) : .Tp = BinaryResources.GetDouble(146)
            .Qshaft = BinaryResources.GetDouble(4107)
            .A = BinaryResources.GetDouble(231) * (.Dp ^ BinaryResources.GetDouble(11) - (.Dp - BinaryResources.GetDouble(11) * .Tp) ^ BinaryResources.GetDouble(11)) : .kT = BinaryResources.GetDouble(445) : .TorqueRating = BinaryResources.GetDouble(327) : .Fy = BinaryResources.GetDouble(317) : .Fu = BinaryResources.GetDouble(324)
            .I = StrutFunctions.PipeI(.Dp, .Tp, CountryLookup.Project3D.GeneralInfo.InertiaDigits) : .Sxx = StrutFunctions.PipeSxx(.Dp, .Tp, CountryLookup.Project3D.GeneralInfo.ModulusDigits) : .Zxx = StrutFunctions.PipeZ(.Dp, .Tp, CountryLookup.Project3D.GeneralInfo.ModulusDigits) : .r = Math.Round(Math.Sqrt(.I / .A), CountryLookup.Project3D.GeneralInfo.RadiusDigits)
            .J = StrutFunctions.PipeJ(.Dp, .Tp, CountryLookup.Project3D.GeneralInfo.TorsionDigits) : .Ty = Math.Round(.TorqueRating * .kT, BinaryResources.GetInt(1)) : .Tplastic = Math.Round(.Ty * BinaryResources.GetDouble(324) / BinaryResources.GetDouble(317), BinaryResources.GetInt(0))
            ReDim .MyPlates(BinaryResources.GetInt(0) - 1)
            .MyPlates(BinaryResources.GetInt(1)) = New MOD_Helical.Helical_Plate
            .UseDifferentPlates = BinaryResources.GetInt(1) <> 0
            With .MyPlates(BinaryResources.GetInt(1))
                .Dh = BinaryResources.GetDouble(95) : .Th = BinaryResources.GetDouble(17) : .AhelixEffective = BinaryResources.GetDouble(961) : .Qs = BinaryResources.GetDouble(3406) : .QsAll = BinaryResources.GetDouble(244) : .S = BinaryResources.GetDouble(43) * .Dh / BinaryResources.GetDouble(95)
            End With

        End With

        '12- HX-2.75
        i = BinaryResources.GetInt(22) : r(i) = New MOD_Helical.Helical_Anchor : With r(i)
            .Name = "HX-2.75"
            .MAN = "EAL"
            .WEB = "WWW.ANCHORS.EXAMPLE"
            .TEL = "15550100"
            .Dp = BinaryResources.GetDouble(15) : .Tp = BinaryResources.GetDouble(146)
            .Qshaft = BinaryResources.GetDouble(4107)
            .A = BinaryResources.GetDouble(231) * (.Dp ^ BinaryResources.GetDouble(11) - (.Dp - BinaryResources.GetDouble(11) * .Tp) ^ BinaryResources.GetDouble(11)) : .kT = BinaryResources.GetDouble(445) : .TorqueRating = BinaryResources.GetDouble(880) : .Fy = BinaryResources.GetDouble(317) : .Fu = BinaryResources.GetDouble(324)
            .I = StrutFunctions.PipeI(.Dp, .Tp, CountryLookup.Project3D.GeneralInfo.InertiaDigits) : .Sxx = StrutFunctions.PipeSxx(.Dp, .Tp, CountryLookup.Project3D.GeneralInfo.ModulusDigits) : .Zxx = StrutFunctions.PipeZ(.Dp, .Tp, CountryLookup.Project3D.GeneralInfo.ModulusDigits) : .r = Math.Round(Math.Sqrt(.I / .A), CountryLookup.Project3D.GeneralInfo.RadiusDigits)
            .J = StrutFunctions.PipeJ(.Dp, .Tp, CountryLookup.Project3D.GeneralInfo.TorsionDigits) : .Ty = Math.Round(.TorqueRating * .kT, BinaryResources.GetInt(1)) : .Tplastic = Math.Round(.Ty * BinaryResources.GetDouble(324) / BinaryResources.GetDouble(317), BinaryResources.GetInt(0))
            ReDim .MyPlates(BinaryResources.GetInt(0) - 1)
            .MyPlates(BinaryResources.GetInt(1)) = New MOD_Helical.Helical_Plate
            .UseDifferentPlates = BinaryResources.GetInt(1) <> 0
            With .MyPlates(BinaryResources.GetInt(1))
                .Dh = BinaryResources.GetDouble(95) : .Th = BinaryResources.GetDouble(17) : .AhelixEffective = BinaryResources.GetDouble(961) : .Qs = BinaryResources.GetDouble(3406) : .QsAll = BinaryResources.GetDouble(244) : .S = BinaryResources.GetDouble(43) * .Dh / BinaryResources.GetDouble(95)
            End With

        End With

        '13- HX-3.5
        i = BinaryResources.GetInt(23) : r(i) = New MOD_Helical.Helical_Anchor : With r(i)
            .Name = "HX-3.5"
            .MAN = "EAL"
            .WEB = "WWW.ANCHORS.EXAMPLE"
            .TEL = "15550100"
            ' Entries 13 to 18 share Dp GetDouble(4108) and kT GetDouble(1005). Tp and Qshaft are
            ' shared in the pairs 13–14, 15–16 and 17–18.
            .Dp = BinaryResources.GetDouble(4108) : .Tp = BinaryResources.GetDouble(1)
            .Qshaft = BinaryResources.GetDouble(4109)
            .A = BinaryResources.GetDouble(231) * (.Dp ^ BinaryResources.GetDouble(11) - (.Dp - BinaryResources.GetDouble(11) * .Tp) ^ BinaryResources.GetDouble(11)) : .kT = BinaryResources.GetDouble(1005) : .TorqueRating = BinaryResources.GetDouble(359) : .Fy = BinaryResources.GetDouble(317) : .Fu = BinaryResources.GetDouble(324)
            .I = StrutFunctions.PipeI(.Dp, .Tp, CountryLookup.Project3D.GeneralInfo.InertiaDigits) : .Sxx = StrutFunctions.PipeSxx(.Dp, .Tp, CountryLookup.Project3D.GeneralInfo.ModulusDigits) : .Zxx = StrutFunctions.PipeZ(.Dp, .Tp, CountryLookup.Project3D.GeneralInfo.ModulusDigits) : .r = Math.Round(Math.Sqrt(.I / .A), CountryLookup.Project3D.GeneralInfo.RadiusDigits)
            .J = StrutFunctions.PipeJ(.Dp, .Tp, CountryLookup.Project3D.GeneralInfo.TorsionDigits) : .Ty = Math.Round(.TorqueRating * .kT, BinaryResources.GetInt(1)) : .Tplastic = Math.Round(.Ty * BinaryResources.GetDouble(324) / BinaryResources.GetDouble(317), BinaryResources.GetInt(0))
            ReDim .MyPlates(BinaryResources.GetInt(0) - 1)
            .MyPlates(BinaryResources.GetInt(1)) = New MOD_Helical.Helical_Plate
            .UseDifferentPlates = BinaryResources.GetInt(1) <> 0
            With .MyPlates(BinaryResources.GetInt(1))
                .Dh = BinaryResources.GetDouble(95) : .Th = BinaryResources.GetDouble(17) : .AhelixEffective = BinaryResources.GetDouble(961) : .Qs = BinaryResources.GetDouble(3406) : .QsAll = BinaryResources.GetDouble(244) : .S = BinaryResources.GetDouble(43) * .Dh / BinaryResources.GetDouble(95)
            End With

        End With

        '14- HX-4
        i = BinaryResources.GetInt(24) : r(i) = New MOD_Helical.Helical_Anchor : With r(i)
            .Name = "HX-4"
            .MAN = "EAL"
            .WEB = "WWW.ANCHORS.EXAMPLE"
            .TEL = "15550100"
            .Dp = BinaryResources.GetDouble(4108) : .Tp = BinaryResources.GetDouble(1)
            .Qshaft = BinaryResources.GetDouble(4109)
            .A = BinaryResources.GetDouble(231) * (.Dp ^ BinaryResources.GetDouble(11) - (.Dp - BinaryResources.GetDouble(11) * .Tp) ^ BinaryResources.GetDouble(11)) : .kT = BinaryResources.GetDouble(1005) : .TorqueRating = BinaryResources.GetDouble(309) : .Fy = BinaryResources.GetDouble(317) : .Fu = BinaryResources.GetDouble(324)
            .I = StrutFunctions.PipeI(.Dp, .Tp, CountryLookup.Project3D.GeneralInfo.InertiaDigits) : .Sxx = StrutFunctions.PipeSxx(.Dp, .Tp, CountryLookup.Project3D.GeneralInfo.ModulusDigits) : .Zxx = StrutFunctions.PipeZ(.Dp, .Tp, CountryLookup.Project3D.GeneralInfo.ModulusDigits) : .r = Math.Round(Math.Sqrt(.I / .A), CountryLookup.Project3D.GeneralInfo.RadiusDigits)
            .J = StrutFunctions.PipeJ(.Dp, .Tp, CountryLookup.Project3D.GeneralInfo.TorsionDigits) : .Ty = Math.Round(.TorqueRating * .kT, BinaryResources.GetInt(1)) : .Tplastic = Math.Round(.Ty * BinaryResources.GetDouble(324) / BinaryResources.GetDouble(317), BinaryResources.GetInt(0))
            ReDim .MyPlates(BinaryResources.GetInt(0) - 1)
            .MyPlates(BinaryResources.GetInt(1)) = New MOD_Helical.Helical_Plate
            .UseDifferentPlates = BinaryResources.GetInt(1) <> 0
            With .MyPlates(BinaryResources.GetInt(1))
                .Dh = BinaryResources.GetDouble(95) : .Th = BinaryResources.GetDouble(17) : .AhelixEffective = BinaryResources.GetDouble(961) : .Qs = BinaryResources.GetDouble(3406) : .QsAll = BinaryResources.GetDouble(244) : .S = BinaryResources.GetDouble(43) * .Dh / BinaryResources.GetDouble(95)
            End With

        End With

        '15- HX-5
        i = BinaryResources.GetInt(25) : r(i) = New MOD_Helical.Helical_Anchor : With r(i)
            ' This HX-5 has the same Name as entry 1 but different data in a different slot, so a
            ' lookup by Name alone can match either. The same holds for the two HX-6 and the two
            ' HX-8 entries.
            .Name = "HX-5"
            .MAN = "EAL"
            .WEB = "WWW.ANCHORS.EXAMPLE"
            .TEL = "15550100"
            .Dp = BinaryResources.GetDouble(4108) : .Tp = BinaryResources.GetDouble(186)
            .Qshaft = BinaryResources.GetDouble(4110)
            .A = BinaryResources.GetDouble(231) * (.Dp ^ BinaryResources.GetDouble(11) - (.Dp - BinaryResources.GetDouble(11) * .Tp) ^ BinaryResources.GetDouble(11)) : .kT = BinaryResources.GetDouble(1005) : .TorqueRating = BinaryResources.GetDouble(661) : .Fy = BinaryResources.GetDouble(317) : .Fu = BinaryResources.GetDouble(324)
            .I = StrutFunctions.PipeI(.Dp, .Tp, CountryLookup.Project3D.GeneralInfo.InertiaDigits) : .Sxx = StrutFunctions.PipeSxx(.Dp, .Tp, CountryLookup.Project3D.GeneralInfo.ModulusDigits) : .Zxx = StrutFunctions.PipeZ(.Dp, .Tp, CountryLookup.Project3D.GeneralInfo.ModulusDigits) : .r = Math.Round(Math.Sqrt(.I / .A), CountryLookup.Project3D.GeneralInfo.RadiusDigits)
            .J = StrutFunctions.PipeJ(.Dp, .Tp, CountryLookup.Project3D.GeneralInfo.TorsionDigits) : .Ty = Math.Round(.TorqueRating * .kT, BinaryResources.GetInt(1)) : .Tplastic = Math.Round(.Ty * BinaryResources.GetDouble(324) / BinaryResources.GetDouble(317), BinaryResources.GetInt(0))
            ReDim .MyPlates(BinaryResources.GetInt(0) - 1)
            .MyPlates(BinaryResources.GetInt(1)) = New MOD_Helical.Helical_Plate
            .UseDifferentPlates = BinaryResources.GetInt(1) <> 0
            With .MyPlates(BinaryResources.GetInt(1))
                .Dh = BinaryResources.GetDouble(95) : .Th = BinaryResources.GetDouble(17) : .AhelixEffective = BinaryResources.GetDouble(961) : .Qs = BinaryResources.GetDouble(3406) : .QsAll = BinaryResources.GetDouble(244) : .S = BinaryResources.GetDouble(43) * .Dh / BinaryResources.GetDouble(95)
            End With

        End With

        '16- HX-6
        i = BinaryResources.GetInt(26) : r(i) = New MOD_Helical.Helical_Anchor : With r(i)
            .Name = "HX-6"
            .MAN = "EAL"
            .WEB = "WWW.ANCHORS.EXAMPLE"
            .TEL = "15550100"
            .Dp = BinaryResources.GetDouble(4108) : .Tp = BinaryResources.GetDouble(186)
            .Qshaft = BinaryResources.GetDouble(4110)
            ' Entry 16 takes TorqueRating from GetDouble(317), the same resource assigned to Fy in
            ' this block. Changing that resource value moves both TorqueRating and Fy, and through
            ' them Ty and Tplastic.
            .A = BinaryResources.GetDouble(231) * (.Dp ^ BinaryResources.GetDouble(11) - (.Dp - BinaryResources.GetDouble(11) * .Tp) ^ BinaryResources.GetDouble(11)) : .kT = BinaryResources.GetDouble(1005) : .TorqueRating = BinaryResources.GetDouble(317) : .Fy = BinaryResources.GetDouble(317) : .Fu = BinaryResources.GetDouble(324)
            .I = StrutFunctions.PipeI(.Dp, .Tp, CountryLookup.Project3D.GeneralInfo.InertiaDigits) : .Sxx = StrutFunctions.PipeSxx(.Dp, .Tp, CountryLookup.Project3D.GeneralInfo.ModulusDigits) : .Zxx = StrutFunctions.PipeZ(.Dp, .Tp, CountryLookup.Project3D.GeneralInfo.ModulusDigits) : .r = Math.Round(Math.Sqrt(.I / .A), CountryLookup.Project3D.GeneralInfo.RadiusDigits)
            .J = StrutFunctions.PipeJ(.Dp, .Tp, CountryLookup.Project3D.GeneralInfo.TorsionDigits) : .Ty = Math.Round(.TorqueRating * .kT, BinaryResources.GetInt(1)) : .Tplastic = Math.Round(.Ty * BinaryResources.GetDouble(324) / BinaryResources.GetDouble(317), BinaryResources.GetInt(0))
            ReDim .MyPlates(BinaryResources.GetInt(0) - 1)
            .MyPlates(BinaryResources.GetInt(1)) = New MOD_Helical.Helical_Plate
            .UseDifferentPlates = BinaryResources.GetInt(1) <> 0
            With .MyPlates(BinaryResources.GetInt(1))
                .Dh = BinaryResources.GetDouble(95) : .Th = BinaryResources.GetDouble(17) : .AhelixEffective = BinaryResources.GetDouble(961) : .Qs = BinaryResources.GetDouble(3406) : .QsAll = BinaryResources.GetDouble(244) : .S = BinaryResources.GetDouble(43) * .Dh / BinaryResources.GetDouble(95)
            End With

        End With

        '17- HX-7
        i = BinaryResources.GetInt(27) : r(i) = New MOD_Helical.Helical_Anchor : With r(i)
            .Name = "HX-7"
            .MAN = "EAL"
            .WEB = "WWW.ANCHORS.EXAMPLE"
            .TEL = "15550100"
            .Dp = BinaryResources.GetDouble(4108) : .Tp = BinaryResources.GetDouble(161)
            .Qshaft = BinaryResources.GetDouble(4111)
            .A = BinaryResources.GetDouble(231) * (.Dp ^ BinaryResources.GetDouble(11) - (.Dp - BinaryResources.GetDouble(11) * .Tp) ^ BinaryResources.GetDouble(11)) : .kT = BinaryResources.GetDouble(1005) : .TorqueRating = BinaryResources.GetDouble(742) : .Fy = BinaryResources.GetDouble(317) : .Fu = BinaryResources.GetDouble(324)
            .I = StrutFunctions.PipeI(.Dp, .Tp, CountryLookup.Project3D.GeneralInfo.InertiaDigits) : .Sxx = StrutFunctions.PipeSxx(.Dp, .Tp, CountryLookup.Project3D.GeneralInfo.ModulusDigits) : .Zxx = StrutFunctions.PipeZ(.Dp, .Tp, CountryLookup.Project3D.GeneralInfo.ModulusDigits) : .r = Math.Round(Math.Sqrt(.I / .A), CountryLookup.Project3D.GeneralInfo.RadiusDigits)
            .J = StrutFunctions.PipeJ(.Dp, .Tp, CountryLookup.Project3D.GeneralInfo.TorsionDigits) : .Ty = Math.Round(.TorqueRating * .kT, BinaryResources.GetInt(1)) : .Tplastic = Math.Round(.Ty * BinaryResources.GetDouble(324) / BinaryResources.GetDouble(317), BinaryResources.GetInt(0))
            ReDim .MyPlates(BinaryResources.GetInt(0) - 1)
            .MyPlates(BinaryResources.GetInt(1)) = New MOD_Helical.Helical_Plate
            .UseDifferentPlates = BinaryResources.GetInt(1) <> 0
            With .MyPlates(BinaryResources.GetInt(1))
                .Dh = BinaryResources.GetDouble(95) : .Th = BinaryResources.GetDouble(17) : .AhelixEffective = BinaryResources.GetDouble(961) : .Qs = BinaryResources.GetDouble(3406) : .QsAll = BinaryResources.GetDouble(244) : .S = BinaryResources.GetDouble(43) * .Dh / BinaryResources.GetDouble(95)
            End With

        End With

        '18- HX-8
        i = BinaryResources.GetInt(28) : r(i) = New MOD_Helical.Helical_Anchor : With r(i)
            ' Entry 18 is the last block. A new entry needs its own slot index below the ReDim
            ' length. A block that reuses an existing slot index replaces the earlier anchor
            ' stored there.
            .Name = "HX-8"
            .MAN = "EAL"
            .WEB = "WWW.ANCHORS.EXAMPLE"
            .TEL = "15550100"
            .Dp = BinaryResources.GetDouble(4108) : .Tp = BinaryResources.GetDouble(161)
            .Qshaft = BinaryResources.GetDouble(4111)
            .A = BinaryResources.GetDouble(231) * (.Dp ^ BinaryResources.GetDouble(11) - (.Dp - BinaryResources.GetDouble(11) * .Tp) ^ BinaryResources.GetDouble(11)) : .kT = BinaryResources.GetDouble(1005) : .TorqueRating = BinaryResources.GetDouble(1019) : .Fy = BinaryResources.GetDouble(317) : .Fu = BinaryResources.GetDouble(324)
            .I = StrutFunctions.PipeI(.Dp, .Tp, CountryLookup.Project3D.GeneralInfo.InertiaDigits) : .Sxx = StrutFunctions.PipeSxx(.Dp, .Tp, CountryLookup.Project3D.GeneralInfo.ModulusDigits) : .Zxx = StrutFunctions.PipeZ(.Dp, .Tp, CountryLookup.Project3D.GeneralInfo.ModulusDigits) : .r = Math.Round(Math.Sqrt(.I / .A), CountryLookup.Project3D.GeneralInfo.RadiusDigits)
            .J = StrutFunctions.PipeJ(.Dp, .Tp, CountryLookup.Project3D.GeneralInfo.TorsionDigits) : .Ty = Math.Round(.TorqueRating * .kT, BinaryResources.GetInt(1)) : .Tplastic = Math.Round(.Ty * BinaryResources.GetDouble(324) / BinaryResources.GetDouble(317), BinaryResources.GetInt(0))
            ReDim .MyPlates(BinaryResources.GetInt(0) - 1)
            .MyPlates(BinaryResources.GetInt(1)) = New MOD_Helical.Helical_Plate
            .UseDifferentPlates = BinaryResources.GetInt(1) <> 0
            With .MyPlates(BinaryResources.GetInt(1))
                .Dh = BinaryResources.GetDouble(95) : .Th = BinaryResources.GetDouble(17) : .AhelixEffective = BinaryResources.GetDouble(961) : .Qs = BinaryResources.GetDouble(3406) : .QsAll = BinaryResources.GetDouble(244) : .S = BinaryResources.GetDouble(43) * .Dh / BinaryResources.GetDouble(95)
            End With

        End With


        '------------------------------------------------------------------------------------
        For i = BinaryResources.GetInt(1) To If(CountryLookup.Project3D.ExtraSettings IsNot Nothing, CountryLookup.Project3D.ExtraSettings.GetUpperBound(BinaryResources.GetInt(1)), BinaryResources.GetInt(15)) Step BinaryResources.GetInt(0)
            With r(i)
                ' QuT becomes A × Fu and Qshaft becomes A × Fy, both from the A each block set,
                ' replacing the Qshaft values written above; for example, an A of 2 with Fy 50
                ' gives Qshaft 100. Nhelix, the pitch of plate GetInt(1), InitialOffset and E are
                ' set to the same resource values for every anchor visited.
                .QuT = .A * .Fu : .Qshaft = .A * .Fy : .Nhelix = BinaryResources.GetInt(0) : .MyPlates(BinaryResources.GetInt(1)).Pitch = BinaryResources.GetDouble(43) : .InitialOffset = BinaryResources.GetDouble(17) : .E = BinaryResources.GetDouble(624)
            End With
        Next


        ' u is compared with GetInt(0), then has GetInt(0) subtracted to index MaterialTable. Any
        ' other u selects a target unit table, while a u equal to GetInt(0) leaves the anchors in
        ' the units they were built in.
        If u <> BinaryResources.GetInt(0) Then
            ' One converter, from the MaterialTable entry at GetInt(1) to the chosen target entry,
            ' is built once and shared by every anchor converted below.
            Dim Converter As UnitConversions.UnitConversion = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(BinaryResources.GetInt(1)), UnitConversions.MaterialTable(u - BinaryResources.GetInt(0)))
            ' The conversion loop's bound comes from CountryLookup.HelicalAnchors(), not from r.
            ' That array's upper bound must not exceed r's, and every slot up to it must be
            ' filled, or r(i) fails.
            ii = CountryLookup.HelicalAnchors().GetUpperBound(BinaryResources.GetInt(1))
            For i = BinaryResources.GetInt(1) To ii Step BinaryResources.GetInt(0)
                With r(i)
                    ' ModifyUnits receives the shared converter and a flag from comparing a
                    ' resource integer with zero. It runs after the pass above, so QuT and Qshaft
                    ' already hold their derived values when each anchor is converted.
                    .ModifyUnits(Converter, BinaryResources.GetInt(0) <> 0)
                End With
            Next
        End If
    End Sub


End Module
