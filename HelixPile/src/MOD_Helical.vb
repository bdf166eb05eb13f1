' Builds eighteen default helical anchors into the caller's array, then converts them to the
' chosen unit system. Entries 0 to 3 take every shaft section property as a typed number. Entries
' 4 to 17 derive area, inertia, section moduli, radius of gyration and torsional constant from
' shaft diameter and wall thickness, and from entry 5 on they derive yield torque from
' TorqueRating times kT. Each entry gets exactly one helix plate in MyPlates(0). A closing pass
' then sets axial capacities, plate pitch, offset and modulus on every entry, so all values start
' in inches, kips, ksi and kip-ft and are converted only after that pass.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module MOD_Helical
    ''' <summary>
    ''' H is ByRef, so the ReDim below replaces whatever array the caller passed. MyU is a 1-based
    ''' index into UnitConvert. A value of 1 keeps the inch-kip values, and any other value selects
    ''' UnitConvert(MyU - 1) as the target, so a value outside UnitConvert's bounds raises an index
    ''' error when the convertor is built.
    ''' </summary>
    Public Sub SetDefault_HelicalAnchors(ByRef H() As Helical_Anchor, ByVal MyU As Integer)
        Dim K As Integer
        Dim ITEM As Integer
        ' ReDim without Preserve discards any previous entries and gives indices 0 to 17, eighteen
        ' slots, each empty until its block below creates an anchor.
        ReDim H(17)
        ' ITEM only picks the slot being filled, and each block sets it by hand, so a new entry
        ' needs a new index and a higher ReDim bound.
        ITEM = 0
        ' Each slot must get its own New object before any field is set, because assigning a field
        ' through an empty slot fails with a null reference.
        H(ITEM) = New Helical_Anchor
        H(ITEM).Name = "Shaft 2-3/8 x 12 inch helix"
        H(ITEM).MAN = "RAM JACK"
        H(ITEM).WEB = "www.ramjack.com"
        H(ITEM).TEL = "Not specified"
        ' Entries 0 to 3 use typed section values instead of the Pipe helpers, so editing Dp or Tp
        ' here does not update A, I, Sxx, Zxx, r or J, and they have to be edited together.
        H(ITEM).Dp = 2.375 'in
        H(ITEM).Tp = 0.19 'in
        H(ITEM).A = 1.304 'in2
        H(ITEM).Fy = 60 'ksi
        H(ITEM).Fu = 80 'ksi
        H(ITEM).I = 0.784 'in4
        H(ITEM).Sxx = 0.66 'in3
        H(ITEM).Zxx = 0.909 'in3
        H(ITEM).r = 0.755 'in
        H(ITEM).J = 1.568 'in4
        H(ITEM).Ty = 4.13 ' kip-ft
        H(ITEM).Tplastic = 4.47 ' kip-ft
        ' This value does not last: the closing loop resets Qshaft to A × Fy for every entry,
        ' which is 1.304 × 60 = 78.24 kips here.
        H(ITEM).Qshaft = 43.5 'kips
        '
        ReDim H(ITEM).MyPlates(0)
        H(ITEM).MyPlates(0) = New Helical_Plate
        ' With UseDifferentPlates False and a single plate, this one plate describes the helix for
        ' the whole anchor.
        H(ITEM).UseDifferentPlates = False
        H(ITEM).MyPlates(0).Dh = 12 'in 
        H(ITEM).MyPlates(0).Th = 0.375 'in
        H(ITEM).MyPlates(0).AhelixEffective = 0.755 'in2
        ' QsAll is half of Qs in every entry of this method, for example 87 → 43.5 here and 128 →
        ' 64 elsewhere, so the two should change together.
        H(ITEM).MyPlates(0).Qs = 87 'kips
        H(ITEM).MyPlates(0).QsAll = 43.5 'kips
        ' Spacing is three helix diameters with the inch diameter divided by 12: 3 × 12 / 12 = 3.
        ' It reads Dh from the plate, so it must stay after the Dh assignment.
        H(ITEM).MyPlates(0).S = 3 * H(ITEM).MyPlates(0).Dh / 12
        '
        H(ITEM).kT = 10
        H(ITEM).TorqueRating = 4 'kip-ft
        '
        ITEM = 1
        H(ITEM) = New Helical_Anchor
        H(ITEM).Name = "Shaft 2-7/8 x 12 inch helix"
        H(ITEM).MAN = "RAM JACK"
        H(ITEM).WEB = "www.ramjack.com"
        H(ITEM).TEL = "Not specified"
        H(ITEM).Dp = 2.875 'in
        H(ITEM).Tp = 0.217 'in
        H(ITEM).A = 1.812 'in2
        H(ITEM).Fy = 60 'ksi
        H(ITEM).Fu = 80 'ksi
        H(ITEM).I = 1.611 'in4
        H(ITEM).Sxx = 1.121 'in3
        H(ITEM).Zxx = 1.536 'in3
        H(ITEM).r = 0.923 'in
        H(ITEM).J = 3.222 'in4
        H(ITEM).Ty = 7.8 ' kip-ft
        H(ITEM).Tplastic = 8.5 ' kip-ft
        ' Like every typed Qshaft, this is replaced by A × Fy at the end, here 1.812 × 60 = 108.72
        ' kips.
        H(ITEM).Qshaft = 43.5 'kips
        '
        ReDim H(ITEM).MyPlates(0)
        H(ITEM).MyPlates(0) = New Helical_Plate
        H(ITEM).UseDifferentPlates = False
        H(ITEM).MyPlates(0).Dh = 12 'in 
        H(ITEM).MyPlates(0).Th = 0.5 'in
        H(ITEM).MyPlates(0).AhelixEffective = 0.74 'in2
        H(ITEM).MyPlates(0).Qs = 128 'kips
        H(ITEM).MyPlates(0).QsAll = 64 'kips
        H(ITEM).MyPlates(0).S = 3 * H(ITEM).MyPlates(0).Dh / 12
        '
        H(ITEM).kT = 9
        H(ITEM).TorqueRating = 4 'kip-ft
        ' TorqueRating and Ty are both typed in the first four entries, so nothing here ties one
        ' to the other.
        ITEM = 2
        H(ITEM) = New Helical_Anchor
        H(ITEM).Name = "Shaft 3-1/2 x 12 inch helix"
        H(ITEM).MAN = "RAM JACK"
        H(ITEM).WEB = "www.ramjack.com"
        H(ITEM).TEL = "Not specified"
        H(ITEM).Dp = 3.5 'in
        H(ITEM).Tp = 0.254 'in
        H(ITEM).A = 2.59 'in2
        H(ITEM).Fy = 60 'ksi
        H(ITEM).Fu = 80 'ksi
        H(ITEM).I = 3.432 'in4
        H(ITEM).Sxx = 1.961 'in3
        H(ITEM).Zxx = 2.682 'in3
        H(ITEM).r = 1.151 'in
        H(ITEM).J = 6.865 'in4
        H(ITEM).Ty = 12.1 ' kip-ft
        H(ITEM).Tplastic = 13 ' kip-ft
        H(ITEM).Qshaft = 43.5 'kips
        '
        ReDim H(ITEM).MyPlates(0)
        H(ITEM).MyPlates(0) = New Helical_Plate
        H(ITEM).UseDifferentPlates = False
        H(ITEM).MyPlates(0).Dh = 12 'in 
        H(ITEM).MyPlates(0).Th = 0.5 'in
        H(ITEM).MyPlates(0).AhelixEffective = 0.719 'in2
        H(ITEM).MyPlates(0).Qs = 161 'kips
        H(ITEM).MyPlates(0).QsAll = 80.5 'kips
        H(ITEM).MyPlates(0).S = 3 * H(ITEM).MyPlates(0).Dh / 12
        '
        H(ITEM).kT = 8
        H(ITEM).TorqueRating = 12 'kip-ft
        ITEM = 3
        H(ITEM) = New Helical_Anchor
        H(ITEM).Name = "Shaft 4-1/2 x 12 inch helix"
        H(ITEM).MAN = "RAM JACK"
        H(ITEM).WEB = "www.ramjack.com"
        H(ITEM).TEL = "Not specified"
        H(ITEM).Dp = 4.5 'in
        H(ITEM).Tp = 0.438 'in
        H(ITEM).A = 5.589 'in2
        H(ITEM).Fy = 60 'ksi
        H(ITEM).Fu = 80 'ksi
        H(ITEM).I = 11.66 'in4
        H(ITEM).Sxx = 5.183 'in3
        H(ITEM).Zxx = 7.255 'in3
        H(ITEM).r = 1.445 'in
        H(ITEM).J = 23.32 'in4
        H(ITEM).Ty = 23 ' kip-ft
        H(ITEM).Tplastic = 25.2 ' kip-ft
        '
        ReDim H(ITEM).MyPlates(0)
        H(ITEM).MyPlates(0) = New Helical_Plate
        H(ITEM).UseDifferentPlates = False
        ' In entry 3 Qshaft is set after the plate array is created rather than before. The order
        ' has no effect, because the closing loop overwrites it.
        H(ITEM).Qshaft = 43.5 'kips
        H(ITEM).MyPlates(0).Dh = 12 'in 
        H(ITEM).MyPlates(0).Th = 0.5 'in
        H(ITEM).MyPlates(0).AhelixEffective = 0.675 'in2
        H(ITEM).MyPlates(0).Qs = 189 'kips
        H(ITEM).MyPlates(0).QsAll = 94.5 'kips
        H(ITEM).MyPlates(0).S = 3 * H(ITEM).MyPlates(0).Dh / 12
        '
        H(ITEM).kT = 8
        H(ITEM).TorqueRating = 21 'kip-ft
        ' Entry 4 begins the computed layout. Area and the Pipe helper calls read Dp and Tp, so
        ' those two must be set first.
        ITEM = 4
        H(ITEM) = New Helical_Anchor
        H(ITEM).Name = "MH313-Galvanized"
        H(ITEM).MAN = "Magnum piering"
        H(ITEM).WEB = "www.magnumpiering.com"
        H(ITEM).TEL = "1-800-822-7437"
        H(ITEM).Dp = 3 'in
        H(ITEM).Tp = 0.125 'in
        ' Annular area is π/4 × (Dp² − (Dp − 2Tp)²). With Dp 3 and Tp 0.125 the bore is 2.75,
        ' giving π/4 × (9 − 7.5625) ≈ 1.129 in².
        H(ITEM).A = Math.PI / 4 * (Math.Pow(H(ITEM).Dp, 2) - Math.Pow(H(ITEM).Dp - 2 * H(ITEM).Tp, 2))    ' in2
        H(ITEM).kT = 8
        H(ITEM).Fy = 65 'ksi
        H(ITEM).Fu = 80 'ksi
        ' The rounding digit counts come from the shared settings in
        ' MOD_3D_Project.Project3D.GeneralInfo, so the stored section values depend on those
        ' settings when this runs.
        H(ITEM).I = PipeI(H(ITEM).Dp, H(ITEM).Tp, MOD_3D_Project.Project3D.GeneralInfo.RoundDX) 'in4
        H(ITEM).Sxx = PipeSxx(H(ITEM).Dp, H(ITEM).Tp, MOD_3D_Project.Project3D.GeneralInfo.RoundSX) 'in3
        H(ITEM).Zxx = PipeZ(H(ITEM).Dp, H(ITEM).Tp, MOD_3D_Project.Project3D.GeneralInfo.RoundSX) 'in3
        H(ITEM).r = Math.Round(Math.Sqrt(H(ITEM).I / H(ITEM).A), MOD_3D_Project.Project3D.GeneralInfo.RoundA) 'in
        H(ITEM).J = PipeJ(H(ITEM).Dp, H(ITEM).Tp, MOD_3D_Project.Project3D.GeneralInfo.RoundIX) 'in4
        ' Unlike entries 5 to 17, this yield torque is a fixed number, not TorqueRating × kT.
        H(ITEM).Ty = 32 ' kip-ft
        ' Plastic torque scales yield torque by the literal ratio 80/65, the Fu and Fy typed for
        ' this entry: 32 × 80 / 65 = 39.38, kept to one decimal as 39.4. Because the ratio is a
        ' literal, it does not follow later edits to Fy or Fu.
        H(ITEM).Tplastic = Math.Round(H(ITEM).Ty * 80 / 65, 1) ' kip-ft
        H(ITEM).Qshaft = 70 'kips
        '
        ReDim H(ITEM).MyPlates(0)
        H(ITEM).MyPlates(0) = New Helical_Plate
        H(ITEM).UseDifferentPlates = False
        H(ITEM).MyPlates(0).Dh = 12 'in 
        H(ITEM).MyPlates(0).Th = 0.5 'in
        H(ITEM).MyPlates(0).AhelixEffective = 0.74 'in2
        H(ITEM).MyPlates(0).Qs = 128 'kips
        H(ITEM).MyPlates(0).QsAll = 64 'kips
        H(ITEM).MyPlates(0).S = 3 * H(ITEM).MyPlates(0).Dh / 12
        '
        H(ITEM).TorqueRating = 4 'kip-ft
        ' Entries 5 to 17 share one computed layout and differ only in name, Dp, Tp, Qshaft, kT
        ' and TorqueRating. Every plate is the same 12 in by 0.5 in helix.
        ITEM = 5
        H(ITEM) = New Helical_Anchor
        H(ITEM).Name = "MH313R-Galvanized"
        H(ITEM).MAN = "Magnum piering"
        H(ITEM).WEB = "www.magnumpiering.com"
        H(ITEM).TEL = "1-800-822-7437"
        H(ITEM).Dp = 3 'in
        H(ITEM).Tp = 0.125 'in
        ' The typed Qshaft is replaced by A × Fy at the end of the method, about 1.129 × 65 ≈ 73.4
        ' kips for this shaft.
        H(ITEM).Qshaft = 70 'kips
        H(ITEM).A = Math.PI / 4 * (Math.Pow(H(ITEM).Dp, 2) - Math.Pow(H(ITEM).Dp - 2 * H(ITEM).Tp, 2))    ' in2
        H(ITEM).kT = 8
        ' TorqueRating and kT must both be set before Ty is derived from them below.
        H(ITEM).TorqueRating = 6 'kip-ft
        H(ITEM).Fy = 65 'ksi
        H(ITEM).Fu = 80 'ksi
        H(ITEM).I = PipeI(H(ITEM).Dp, H(ITEM).Tp, MOD_3D_Project.Project3D.GeneralInfo.RoundDX) 'in4
        H(ITEM).Sxx = PipeSxx(H(ITEM).Dp, H(ITEM).Tp, MOD_3D_Project.Project3D.GeneralInfo.RoundSX) 'in3
        H(ITEM).Zxx = PipeZ(H(ITEM).Dp, H(ITEM).Tp, MOD_3D_Project.Project3D.GeneralInfo.RoundSX) 'in3
        H(ITEM).r = Math.Round(Math.Sqrt(H(ITEM).I / H(ITEM).A), MOD_3D_Project.Project3D.GeneralInfo.RoundA) 'in
        H(ITEM).J = PipeJ(H(ITEM).Dp, H(ITEM).Tp, MOD_3D_Project.Project3D.GeneralInfo.RoundIX) 'in4
        ' Yield torque is rating × kT rounded to a whole number: 6 × 8 = 48. Math.Round with zero
        ' digits sends an exact .5 to the even neighbour.
        H(ITEM).Ty = Math.Round(H(ITEM).TorqueRating * H(ITEM).kT, 0) ' kip-ft
        ' 48 × 80 / 65 = 59.08, kept to one decimal as 59.1.
        H(ITEM).Tplastic = Math.Round(H(ITEM).Ty * 80 / 65, 1) ' kip-ft
        '
        ReDim H(ITEM).MyPlates(0)
        H(ITEM).MyPlates(0) = New Helical_Plate
        H(ITEM).UseDifferentPlates = False
        H(ITEM).MyPlates(0).Dh = 12 'in 
        H(ITEM).MyPlates(0).Th = 0.5 'in
        H(ITEM).MyPlates(0).AhelixEffective = 0.74 'in2
        H(ITEM).MyPlates(0).Qs = 128 'kips
        H(ITEM).MyPlates(0).QsAll = 64 'kips
        H(ITEM).MyPlates(0).S = 3 * H(ITEM).MyPlates(0).Dh / 12
        ITEM = 6
        H(ITEM) = New Helical_Anchor
        H(ITEM).Name = "MH325-Galvanized"
        H(ITEM).MAN = "Magnum piering"
        H(ITEM).WEB = "www.magnumpiering.com"
        H(ITEM).TEL = "1-800-822-7437"
        H(ITEM).Dp = 3 'in
        H(ITEM).Tp = 0.25 'in
        H(ITEM).Qshaft = 136 'kips
        ' The 0.25 in wall leaves a 2.5 in bore, so the area is π/4 × (9 − 6.25) ≈ 2.160 in²,
        ' nearly twice that of entry 5.
        H(ITEM).A = Math.PI / 4 * (Math.Pow(H(ITEM).Dp, 2) - Math.Pow(H(ITEM).Dp - 2 * H(ITEM).Tp, 2))    ' in2
        H(ITEM).kT = 8
        H(ITEM).TorqueRating = 8.7 'kip-ft
        H(ITEM).Fy = 65 'ksi
        H(ITEM).Fu = 80 'ksi
        H(ITEM).I = PipeI(H(ITEM).Dp, H(ITEM).Tp, MOD_3D_Project.Project3D.GeneralInfo.RoundDX) 'in4
        H(ITEM).Sxx = PipeSxx(H(ITEM).Dp, H(ITEM).Tp, MOD_3D_Project.Project3D.GeneralInfo.RoundSX) 'in3
        H(ITEM).Zxx = PipeZ(H(ITEM).Dp, H(ITEM).Tp, MOD_3D_Project.Project3D.GeneralInfo.RoundSX) 'in3
        H(ITEM).r = Math.Round(Math.Sqrt(H(ITEM).I / H(ITEM).A), MOD_3D_Project.Project3D.GeneralInfo.RoundA) 'in
        H(ITEM).J = PipeJ(H(ITEM).Dp, H(ITEM).Tp, MOD_3D_Project.Project3D.GeneralInfo.RoundIX) 'in4
        ' 8.7 × 8 = 69.6, rounded to 70 kip-ft. The next line gives 70 × 80 / 65 = 86.15, kept as
        ' 86.2.
        H(ITEM).Ty = Math.Round(H(ITEM).TorqueRating * H(ITEM).kT, 0) ' kip-ft
        H(ITEM).Tplastic = Math.Round(H(ITEM).Ty * 80 / 65, 1) ' kip-ft
        '
        ReDim H(ITEM).MyPlates(0)
        H(ITEM).MyPlates(0) = New Helical_Plate
        H(ITEM).UseDifferentPlates = False
        H(ITEM).MyPlates(0).Dh = 12 'in 
        H(ITEM).MyPlates(0).Th = 0.5 'in
        H(ITEM).MyPlates(0).AhelixEffective = 0.74 'in2
        H(ITEM).MyPlates(0).Qs = 128 'kips
        H(ITEM).MyPlates(0).QsAll = 64 'kips
        H(ITEM).MyPlates(0).S = 3 * H(ITEM).MyPlates(0).Dh / 12
        ' Entries 6 to 17 come in pairs (6/7, 8/9, 10/11, 12/13, 14/15, 16/17) that match in Dp,
        ' Tp, Qshaft and kT. Each pair differs only in Name and TorqueRating, and therefore in Ty
        ' and Tplastic.
        ITEM = 7
        H(ITEM) = New Helical_Anchor
        H(ITEM).Name = "MH325R-Galvanized"
        H(ITEM).MAN = "Magnum piering"
        H(ITEM).WEB = "www.magnumpiering.com"
        H(ITEM).TEL = "1-800-822-7437"
        H(ITEM).Dp = 3 'in
        H(ITEM).Tp = 0.25 'in
        H(ITEM).Qshaft = 136 'kips
        H(ITEM).A = Math.PI / 4 * (Math.Pow(H(ITEM).Dp, 2) - Math.Pow(H(ITEM).Dp - 2 * H(ITEM).Tp, 2))    ' in2
        H(ITEM).kT = 8
        H(ITEM).TorqueRating = 12.7 'kip-ft
        H(ITEM).Fy = 65 'ksi
        H(ITEM).Fu = 80 'ksi
        H(ITEM).I = PipeI(H(ITEM).Dp, H(ITEM).Tp, MOD_3D_Project.Project3D.GeneralInfo.RoundDX) 'in4
        H(ITEM).Sxx = PipeSxx(H(ITEM).Dp, H(ITEM).Tp, MOD_3D_Project.Project3D.GeneralInfo.RoundSX) 'in3
        H(ITEM).Zxx = PipeZ(H(ITEM).Dp, H(ITEM).Tp, MOD_3D_Project.Project3D.GeneralInfo.RoundSX) 'in3
        H(ITEM).r = Math.Round(Math.Sqrt(H(ITEM).I / H(ITEM).A), MOD_3D_Project.Project3D.GeneralInfo.RoundA) 'in
        H(ITEM).J = PipeJ(H(ITEM).Dp, H(ITEM).Tp, MOD_3D_Project.Project3D.GeneralInfo.RoundIX) 'in4
        ' 12.7 × 8 = 101.6, rounded to 102. Tplastic is then 102 × 80 / 65 = 125.54, kept as
        ' 125.5.
        H(ITEM).Ty = Math.Round(H(ITEM).TorqueRating * H(ITEM).kT, 0) ' kip-ft
        H(ITEM).Tplastic = Math.Round(H(ITEM).Ty * 80 / 65, 1) ' kip-ft
        '
        ReDim H(ITEM).MyPlates(0)
        H(ITEM).MyPlates(0) = New Helical_Plate
        H(ITEM).UseDifferentPlates = False
        H(ITEM).MyPlates(0).Dh = 12 'in 
        H(ITEM).MyPlates(0).Th = 0.5 'in
        H(ITEM).MyPlates(0).AhelixEffective = 0.74 'in2
        H(ITEM).MyPlates(0).Qs = 128 'kips
        H(ITEM).MyPlates(0).QsAll = 64 'kips
        H(ITEM).MyPlates(0).S = 3 * H(ITEM).MyPlates(0).Dh / 12
        ITEM = 8
        H(ITEM) = New Helical_Anchor
        H(ITEM).Name = "MH425-Galvanized"
        H(ITEM).MAN = "Magnum piering"
        H(ITEM).WEB = "www.magnumpiering.com"
        H(ITEM).TEL = "1-800-822-7437"
        H(ITEM).Dp = 4 'in
        H(ITEM).Tp = 0.25 'in
        H(ITEM).Qshaft = 210 'kips
        ' A 4 in shaft with a 0.25 in wall has a 3.5 in bore: π/4 × (16 − 12.25) ≈ 2.945 in², so
        ' the closing loop sets Qshaft to about 2.945 × 65 ≈ 191.4 kips.
        H(ITEM).A = Math.PI / 4 * (Math.Pow(H(ITEM).Dp, 2) - Math.Pow(H(ITEM).Dp - 2 * H(ITEM).Tp, 2))    ' in2
        ' kT drops to 5.7 for the 4 in shafts. With TorqueRating 24 this gives Ty = round(136.8) =
        ' 137.
        H(ITEM).kT = 5.7
        H(ITEM).TorqueRating = 24 'kip-ft
        H(ITEM).Fy = 65 'ksi
        H(ITEM).Fu = 80 'ksi
        H(ITEM).I = PipeI(H(ITEM).Dp, H(ITEM).Tp, MOD_3D_Project.Project3D.GeneralInfo.RoundDX) 'in4
        H(ITEM).Sxx = PipeSxx(H(ITEM).Dp, H(ITEM).Tp, MOD_3D_Project.Project3D.GeneralInfo.RoundSX) 'in3
        H(ITEM).Zxx = PipeZ(H(ITEM).Dp, H(ITEM).Tp, MOD_3D_Project.Project3D.GeneralInfo.RoundSX) 'in3
        H(ITEM).r = Math.Round(Math.Sqrt(H(ITEM).I / H(ITEM).A), MOD_3D_Project.Project3D.GeneralInfo.RoundA) 'in
        H(ITEM).J = PipeJ(H(ITEM).Dp, H(ITEM).Tp, MOD_3D_Project.Project3D.GeneralInfo.RoundIX) 'in4
        H(ITEM).Ty = Math.Round(H(ITEM).TorqueRating * H(ITEM).kT, 0) ' kip-ft
        H(ITEM).Tplastic = Math.Round(H(ITEM).Ty * 80 / 65, 1) ' kip-ft
        '
        ReDim H(ITEM).MyPlates(0)
        H(ITEM).MyPlates(0) = New Helical_Plate
        H(ITEM).UseDifferentPlates = False
        H(ITEM).MyPlates(0).Dh = 12 'in 
        H(ITEM).MyPlates(0).Th = 0.5 'in
        H(ITEM).MyPlates(0).AhelixEffective = 0.74 'in2
        H(ITEM).MyPlates(0).Qs = 128 'kips
        H(ITEM).MyPlates(0).QsAll = 64 'kips
        H(ITEM).MyPlates(0).S = 3 * H(ITEM).MyPlates(0).Dh / 12
        ITEM = 9
        H(ITEM) = New Helical_Anchor
        H(ITEM).Name = "MH425R-Galvanized"
        H(ITEM).MAN = "Magnum piering"
        H(ITEM).WEB = "www.magnumpiering.com"
        H(ITEM).TEL = "1-800-822-7437"
        H(ITEM).Dp = 4 'in
        H(ITEM).Tp = 0.25 'in
        H(ITEM).Qshaft = 210 'kips
        H(ITEM).A = Math.PI / 4 * (Math.Pow(H(ITEM).Dp, 2) - Math.Pow(H(ITEM).Dp - 2 * H(ITEM).Tp, 2))    ' in2
        H(ITEM).kT = 5.7
        H(ITEM).TorqueRating = 28 'kip-ft
        H(ITEM).Fy = 65 'ksi
        H(ITEM).Fu = 80 'ksi
        H(ITEM).I = PipeI(H(ITEM).Dp, H(ITEM).Tp, MOD_3D_Project.Project3D.GeneralInfo.RoundDX) 'in4
        H(ITEM).Sxx = PipeSxx(H(ITEM).Dp, H(ITEM).Tp, MOD_3D_Project.Project3D.GeneralInfo.RoundSX) 'in3
        H(ITEM).Zxx = PipeZ(H(ITEM).Dp, H(ITEM).Tp, MOD_3D_Project.Project3D.GeneralInfo.RoundSX) 'in3
        H(ITEM).r = Math.Round(Math.Sqrt(H(ITEM).I / H(ITEM).A), MOD_3D_Project.Project3D.GeneralInfo.RoundA) 'in
        H(ITEM).J = PipeJ(H(ITEM).Dp, H(ITEM).Tp, MOD_3D_Project.Project3D.GeneralInfo.RoundIX) 'in4
        ' 28 × 5.7 = 159.6, rounded to 160. Tplastic is 160 × 80 / 65 = 196.92, kept as 196.9.
        H(ITEM).Ty = Math.Round(H(ITEM).TorqueRating * H(ITEM).kT, 0) ' kip-ft
        H(ITEM).Tplastic = Math.Round(H(ITEM).Ty * 80 / 65, 1) ' kip-ft
        '
        ReDim H(ITEM).MyPlates(0)
        H(ITEM).MyPlates(0) = New Helical_Plate
        H(ITEM).UseDifferentPlates = False
        H(ITEM).MyPlates(0).Dh = 12 'in 
        H(ITEM).MyPlates(0).Th = 0.5 'in
        H(ITEM).MyPlates(0).AhelixEffective = 0.74 'in2
        H(ITEM).MyPlates(0).Qs = 128 'kips
        H(ITEM).MyPlates(0).QsAll = 64 'kips
        H(ITEM).MyPlates(0).S = 3 * H(ITEM).MyPlates(0).Dh / 12
        ITEM = 10
        H(ITEM) = New Helical_Anchor
        H(ITEM).Name = "MH431-Galvanized"
        H(ITEM).MAN = "Magnum piering"
        H(ITEM).WEB = "www.magnumpiering.com"
        H(ITEM).TEL = "1-800-822-7437"
        H(ITEM).Dp = 4 'in
        H(ITEM).Tp = 0.31 'in
        H(ITEM).Qshaft = 262 'kips
        ' A 0.31 in wall leaves a 3.38 in bore: π/4 × (16 − 11.4244) ≈ 3.594 in².
        H(ITEM).A = Math.PI / 4 * (Math.Pow(H(ITEM).Dp, 2) - Math.Pow(H(ITEM).Dp - 2 * H(ITEM).Tp, 2))    ' in2
        H(ITEM).kT = 5.7
        H(ITEM).TorqueRating = 29 'kip-ft
        H(ITEM).Fy = 65 'ksi
        H(ITEM).Fu = 80 'ksi
        H(ITEM).I = PipeI(H(ITEM).Dp, H(ITEM).Tp, MOD_3D_Project.Project3D.GeneralInfo.RoundDX) 'in4
        H(ITEM).Sxx = PipeSxx(H(ITEM).Dp, H(ITEM).Tp, MOD_3D_Project.Project3D.GeneralInfo.RoundSX) 'in3
        H(ITEM).Zxx = PipeZ(H(ITEM).Dp, H(ITEM).Tp, MOD_3D_Project.Project3D.GeneralInfo.RoundSX) 'in3
        H(ITEM).r = Math.Round(Math.Sqrt(H(ITEM).I / H(ITEM).A), MOD_3D_Project.Project3D.GeneralInfo.RoundA) 'in
        H(ITEM).J = PipeJ(H(ITEM).Dp, H(ITEM).Tp, MOD_3D_Project.Project3D.GeneralInfo.RoundIX) 'in4
        ' 29 × 5.7 = 165.3, rounded down to 165.
        H(ITEM).Ty = Math.Round(H(ITEM).TorqueRating * H(ITEM).kT, 0) ' kip-ft
        H(ITEM).Tplastic = Math.Round(H(ITEM).Ty * 80 / 65, 1) ' kip-ft
        '
        ReDim H(ITEM).MyPlates(0)
        H(ITEM).MyPlates(0) = New Helical_Plate
        H(ITEM).UseDifferentPlates = False
        H(ITEM).MyPlates(0).Dh = 12 'in 
        H(ITEM).MyPlates(0).Th = 0.5 'in
        H(ITEM).MyPlates(0).AhelixEffective = 0.74 'in2
        H(ITEM).MyPlates(0).Qs = 128 'kips
        H(ITEM).MyPlates(0).QsAll = 64 'kips
        H(ITEM).MyPlates(0).S = 3 * H(ITEM).MyPlates(0).Dh / 12
        '
        ITEM = 11
        H(ITEM) = New Helical_Anchor
        H(ITEM).Name = "MH431R-Galvanized"
        H(ITEM).MAN = "Magnum piering"
        H(ITEM).WEB = "www.magnumpiering.com"
        H(ITEM).TEL = "1-800-822-7437"
        H(ITEM).Dp = 4 'in
        H(ITEM).Tp = 0.31 'in
        H(ITEM).Qshaft = 262 'kips
        H(ITEM).A = Math.PI / 4 * (Math.Pow(H(ITEM).Dp, 2) - Math.Pow(H(ITEM).Dp - 2 * H(ITEM).Tp, 2))    ' in2
        H(ITEM).kT = 5.7
        H(ITEM).TorqueRating = 34 'kip-ft
        H(ITEM).Fy = 65 'ksi
        H(ITEM).Fu = 80 'ksi
        H(ITEM).I = PipeI(H(ITEM).Dp, H(ITEM).Tp, MOD_3D_Project.Project3D.GeneralInfo.RoundDX) 'in4
        H(ITEM).Sxx = PipeSxx(H(ITEM).Dp, H(ITEM).Tp, MOD_3D_Project.Project3D.GeneralInfo.RoundSX) 'in3
        H(ITEM).Zxx = PipeZ(H(ITEM).Dp, H(ITEM).Tp, MOD_3D_Project.Project3D.GeneralInfo.RoundSX) 'in3
        H(ITEM).r = Math.Round(Math.Sqrt(H(ITEM).I / H(ITEM).A), MOD_3D_Project.Project3D.GeneralInfo.RoundA) 'in
        H(ITEM).J = PipeJ(H(ITEM).Dp, H(ITEM).Tp, MOD_3D_Project.Project3D.GeneralInfo.RoundIX) 'in4
        ' 34 × 5.7 = 193.8, rounded up to 194.
        H(ITEM).Ty = Math.Round(H(ITEM).TorqueRating * H(ITEM).kT, 0) ' kip-ft
        H(ITEM).Tplastic = Math.Round(H(ITEM).Ty * 80 / 65, 1) ' kip-ft
        '
        ReDim H(ITEM).MyPlates(0)
        H(ITEM).MyPlates(0) = New Helical_Plate
        H(ITEM).UseDifferentPlates = False
        H(ITEM).MyPlates(0).Dh = 12 'in 
        H(ITEM).MyPlates(0).Th = 0.5 'in
        H(ITEM).MyPlates(0).AhelixEffective = 0.74 'in2
        H(ITEM).MyPlates(0).Qs = 128 'kips
        H(ITEM).MyPlates(0).QsAll = 64 'kips
        H(ITEM).MyPlates(0).S = 3 * H(ITEM).MyPlates(0).Dh / 12
        '
        ITEM = 12
        H(ITEM) = New Helical_Anchor
        H(ITEM).Name = "MH625-Galvanized"
        H(ITEM).MAN = "Magnum piering"
        H(ITEM).WEB = "www.magnumpiering.com"
        H(ITEM).TEL = "1-800-822-7437"
        H(ITEM).Dp = 5.72 'in
        H(ITEM).Tp = 0.25 'in
        H(ITEM).Qshaft = 272 'kips
        ' For the 5.72 in shaft with a 0.25 in wall the bore is 5.22: π/4 × (32.7184 − 27.2484) ≈
        ' 4.296 in².
        H(ITEM).A = Math.PI / 4 * (Math.Pow(H(ITEM).Dp, 2) - Math.Pow(H(ITEM).Dp - 2 * H(ITEM).Tp, 2))    ' in2
        H(ITEM).kT = 4.6
        H(ITEM).TorqueRating = 40 'kip-ft
        H(ITEM).Fy = 65 'ksi
        H(ITEM).Fu = 80 'ksi
        H(ITEM).I = PipeI(H(ITEM).Dp, H(ITEM).Tp, MOD_3D_Project.Project3D.GeneralInfo.RoundDX) 'in4
        H(ITEM).Sxx = PipeSxx(H(ITEM).Dp, H(ITEM).Tp, MOD_3D_Project.Project3D.GeneralInfo.RoundSX) 'in3
        H(ITEM).Zxx = PipeZ(H(ITEM).Dp, H(ITEM).Tp, MOD_3D_Project.Project3D.GeneralInfo.RoundSX) 'in3
        H(ITEM).r = Math.Round(Math.Sqrt(H(ITEM).I / H(ITEM).A), MOD_3D_Project.Project3D.GeneralInfo.RoundA) 'in
        H(ITEM).J = PipeJ(H(ITEM).Dp, H(ITEM).Tp, MOD_3D_Project.Project3D.GeneralInfo.RoundIX) 'in4
        ' 40 × 4.6 = 184. Tplastic is 184 × 80 / 65 = 226.46, kept as 226.5.
        H(ITEM).Ty = Math.Round(H(ITEM).TorqueRating * H(ITEM).kT, 0) ' kip-ft
        H(ITEM).Tplastic = Math.Round(H(ITEM).Ty * 80 / 65, 1) ' kip-ft
        '
        ReDim H(ITEM).MyPlates(0)
        H(ITEM).MyPlates(0) = New Helical_Plate
        H(ITEM).UseDifferentPlates = False
        H(ITEM).MyPlates(0).Dh = 12 'in 
        H(ITEM).MyPlates(0).Th = 0.5 'in
        H(ITEM).MyPlates(0).AhelixEffective = 0.74 'in2
        H(ITEM).MyPlates(0).Qs = 128 'kips
        H(ITEM).MyPlates(0).QsAll = 64 'kips
        H(ITEM).MyPlates(0).S = 3 * H(ITEM).MyPlates(0).Dh / 12
        ITEM = 13
        H(ITEM) = New Helical_Anchor
        H(ITEM).Name = "MH625R-Galvanized"
        H(ITEM).MAN = "Magnum piering"
        H(ITEM).WEB = "www.magnumpiering.com"
        H(ITEM).TEL = "1-800-822-7437"
        H(ITEM).Dp = 5.72 'in
        H(ITEM).Tp = 0.25 'in
        H(ITEM).Qshaft = 272 'kips
        H(ITEM).A = Math.PI / 4 * (Math.Pow(H(ITEM).Dp, 2) - Math.Pow(H(ITEM).Dp - 2 * H(ITEM).Tp, 2))    ' in2
        H(ITEM).kT = 4.6
        H(ITEM).TorqueRating = 45 'kip-ft
        H(ITEM).Fy = 65 'ksi
        H(ITEM).Fu = 80 'ksi
        H(ITEM).I = PipeI(H(ITEM).Dp, H(ITEM).Tp, MOD_3D_Project.Project3D.GeneralInfo.RoundDX) 'in4
        H(ITEM).Sxx = PipeSxx(H(ITEM).Dp, H(ITEM).Tp, MOD_3D_Project.Project3D.GeneralInfo.RoundSX) 'in3
        H(ITEM).Zxx = PipeZ(H(ITEM).Dp, H(ITEM).Tp, MOD_3D_Project.Project3D.GeneralInfo.RoundSX) 'in3
        H(ITEM).r = Math.Round(Math.Sqrt(H(ITEM).I / H(ITEM).A), MOD_3D_Project.Project3D.GeneralInfo.RoundA) 'in
        H(ITEM).J = PipeJ(H(ITEM).Dp, H(ITEM).Tp, MOD_3D_Project.Project3D.GeneralInfo.RoundIX) 'in4
        ' 45 × 4.6 = 207, so Tplastic is 207 × 80 / 65 = 254.77, kept as 254.8.
        H(ITEM).Ty = Math.Round(H(ITEM).TorqueRating * H(ITEM).kT, 0) ' kip-ft
        H(ITEM).Tplastic = Math.Round(H(ITEM).Ty * 80 / 65, 1) ' kip-ft
        '
        ReDim H(ITEM).MyPlates(0)
        H(ITEM).MyPlates(0) = New Helical_Plate
        H(ITEM).UseDifferentPlates = False
        H(ITEM).MyPlates(0).Dh = 12 'in 
        H(ITEM).MyPlates(0).Th = 0.5 'in
        H(ITEM).MyPlates(0).AhelixEffective = 0.74 'in2
        H(ITEM).MyPlates(0).Qs = 128 'kips
        H(ITEM).MyPlates(0).QsAll = 64 'kips
        H(ITEM).MyPlates(0).S = 3 * H(ITEM).MyPlates(0).Dh / 12
        ITEM = 14
        H(ITEM) = New Helical_Anchor
        H(ITEM).Name = "MH637-Galvanized"
        H(ITEM).MAN = "Magnum piering"
        H(ITEM).WEB = "www.magnumpiering.com"
        H(ITEM).TEL = "1-800-822-7437"
        H(ITEM).Dp = 5.72 'in
        H(ITEM).Tp = 0.37 'in
        H(ITEM).Qshaft = 392 'kips
        H(ITEM).A = Math.PI / 4 * (Math.Pow(H(ITEM).Dp, 2) - Math.Pow(H(ITEM).Dp - 2 * H(ITEM).Tp, 2))    ' in2
        H(ITEM).kT = 4.6
        H(ITEM).TorqueRating = 58 'kip-ft
        H(ITEM).Fy = 65 'ksi
        H(ITEM).Fu = 80 'ksi
        H(ITEM).I = PipeI(H(ITEM).Dp, H(ITEM).Tp, MOD_3D_Project.Project3D.GeneralInfo.RoundDX) 'in4
        H(ITEM).Sxx = PipeSxx(H(ITEM).Dp, H(ITEM).Tp, MOD_3D_Project.Project3D.GeneralInfo.RoundSX) 'in3
        H(ITEM).Zxx = PipeZ(H(ITEM).Dp, H(ITEM).Tp, MOD_3D_Project.Project3D.GeneralInfo.RoundSX) 'in3
        H(ITEM).r = Math.Round(Math.Sqrt(H(ITEM).I / H(ITEM).A), MOD_3D_Project.Project3D.GeneralInfo.RoundA) 'in
        H(ITEM).J = PipeJ(H(ITEM).Dp, H(ITEM).Tp, MOD_3D_Project.Project3D.GeneralInfo.RoundIX) 'in4
        ' 58 × 4.6 = 266.8, rounded to 267.
        H(ITEM).Ty = Math.Round(H(ITEM).TorqueRating * H(ITEM).kT, 0) ' kip-ft
        H(ITEM).Tplastic = Math.Round(H(ITEM).Ty * 80 / 65, 1) ' kip-ft
        '
        ReDim H(ITEM).MyPlates(0)
        H(ITEM).MyPlates(0) = New Helical_Plate
        H(ITEM).UseDifferentPlates = False
        H(ITEM).MyPlates(0).Dh = 12 'in 
        H(ITEM).MyPlates(0).Th = 0.5 'in
        H(ITEM).MyPlates(0).AhelixEffective = 0.74 'in2
        H(ITEM).MyPlates(0).Qs = 128 'kips
        H(ITEM).MyPlates(0).QsAll = 64 'kips
        H(ITEM).MyPlates(0).S = 3 * H(ITEM).MyPlates(0).Dh / 12
        ITEM = 15
        H(ITEM) = New Helical_Anchor
        H(ITEM).Name = "MH637R-Galvanized"
        H(ITEM).MAN = "Magnum piering"
        H(ITEM).WEB = "www.magnumpiering.com"
        H(ITEM).TEL = "1-800-822-7437"
        H(ITEM).Dp = 5.72 'in
        H(ITEM).Tp = 0.37 'in
        H(ITEM).Qshaft = 392 'kips
        H(ITEM).A = Math.PI / 4 * (Math.Pow(H(ITEM).Dp, 2) - Math.Pow(H(ITEM).Dp - 2 * H(ITEM).Tp, 2))    ' in2
        H(ITEM).kT = 4.6
        H(ITEM).TorqueRating = 65 'kip-ft
        H(ITEM).Fy = 65 'ksi
        H(ITEM).Fu = 80 'ksi
        H(ITEM).I = PipeI(H(ITEM).Dp, H(ITEM).Tp, MOD_3D_Project.Project3D.GeneralInfo.RoundDX) 'in4
        H(ITEM).Sxx = PipeSxx(H(ITEM).Dp, H(ITEM).Tp, MOD_3D_Project.Project3D.GeneralInfo.RoundSX) 'in3
        H(ITEM).Zxx = PipeZ(H(ITEM).Dp, H(ITEM).Tp, MOD_3D_Project.Project3D.GeneralInfo.RoundSX) 'in3
        H(ITEM).r = Math.Round(Math.Sqrt(H(ITEM).I / H(ITEM).A), MOD_3D_Project.Project3D.GeneralInfo.RoundA) 'in
        H(ITEM).J = PipeJ(H(ITEM).Dp, H(ITEM).Tp, MOD_3D_Project.Project3D.GeneralInfo.RoundIX) 'in4
        ' 65 × 4.6 = 299, giving Tplastic 299 × 80 / 65 = 368.0.
        H(ITEM).Ty = Math.Round(H(ITEM).TorqueRating * H(ITEM).kT, 0) ' kip-ft
        H(ITEM).Tplastic = Math.Round(H(ITEM).Ty * 80 / 65, 1) ' kip-ft
        '
        ReDim H(ITEM).MyPlates(0)
        H(ITEM).MyPlates(0) = New Helical_Plate
        H(ITEM).UseDifferentPlates = False
        H(ITEM).MyPlates(0).Dh = 12 'in 
        H(ITEM).MyPlates(0).Th = 0.5 'in
        H(ITEM).MyPlates(0).AhelixEffective = 0.74 'in2
        H(ITEM).MyPlates(0).Qs = 128 'kips
        H(ITEM).MyPlates(0).QsAll = 64 'kips
        H(ITEM).MyPlates(0).S = 3 * H(ITEM).MyPlates(0).Dh / 12
        '
        ITEM = 16
        H(ITEM) = New Helical_Anchor
        H(ITEM).Name = "MH646-Galvanized"
        H(ITEM).MAN = "Magnum piering"
        H(ITEM).WEB = "www.magnumpiering.com"
        H(ITEM).TEL = "1-800-822-7437"
        H(ITEM).Dp = 5.72 'in
        H(ITEM).Tp = 0.46 'in
        H(ITEM).Qshaft = 506 'kips
        ' A 0.46 in wall leaves a 4.8 in bore: π/4 × (32.7184 − 23.04) ≈ 7.601 in², the largest
        ' area in the list.
        H(ITEM).A = Math.PI / 4 * (Math.Pow(H(ITEM).Dp, 2) - Math.Pow(H(ITEM).Dp - 2 * H(ITEM).Tp, 2))    ' in2
        H(ITEM).kT = 4.6
        H(ITEM).TorqueRating = 74 'kip-ft
        H(ITEM).Fy = 65 'ksi
        H(ITEM).Fu = 80 'ksi
        H(ITEM).I = PipeI(H(ITEM).Dp, H(ITEM).Tp, MOD_3D_Project.Project3D.GeneralInfo.RoundDX) 'in4
        H(ITEM).Sxx = PipeSxx(H(ITEM).Dp, H(ITEM).Tp, MOD_3D_Project.Project3D.GeneralInfo.RoundSX) 'in3
        H(ITEM).Zxx = PipeZ(H(ITEM).Dp, H(ITEM).Tp, MOD_3D_Project.Project3D.GeneralInfo.RoundSX) 'in3
        H(ITEM).r = Math.Round(Math.Sqrt(H(ITEM).I / H(ITEM).A), MOD_3D_Project.Project3D.GeneralInfo.RoundA) 'in
        H(ITEM).J = PipeJ(H(ITEM).Dp, H(ITEM).Tp, MOD_3D_Project.Project3D.GeneralInfo.RoundIX) 'in4
        ' 74 × 4.6 = 340.4, rounded down to 340.
        H(ITEM).Ty = Math.Round(H(ITEM).TorqueRating * H(ITEM).kT, 0) ' kip-ft
        H(ITEM).Tplastic = Math.Round(H(ITEM).Ty * 80 / 65, 1) ' kip-ft
        '
        ReDim H(ITEM).MyPlates(0)
        H(ITEM).MyPlates(0) = New Helical_Plate
        H(ITEM).UseDifferentPlates = False
        H(ITEM).MyPlates(0).Dh = 12 'in 
        H(ITEM).MyPlates(0).Th = 0.5 'in
        H(ITEM).MyPlates(0).AhelixEffective = 0.74 'in2
        H(ITEM).MyPlates(0).Qs = 128 'kips
        H(ITEM).MyPlates(0).QsAll = 64 'kips
        H(ITEM).MyPlates(0).S = 3 * H(ITEM).MyPlates(0).Dh / 12
        ITEM = 17
        H(ITEM) = New Helical_Anchor
        H(ITEM).Name = "MH646R-Galvanized"
        H(ITEM).MAN = "Magnum piering"
        H(ITEM).WEB = "www.magnumpiering.com"
        H(ITEM).TEL = "1-800-822-7437"
        H(ITEM).Dp = 5.72 'in
        H(ITEM).Tp = 0.46 'in
        H(ITEM).Qshaft = 506 'kips
        H(ITEM).A = Math.PI / 4 * (Math.Pow(H(ITEM).Dp, 2) - Math.Pow(H(ITEM).Dp - 2 * H(ITEM).Tp, 2))    ' in2
        H(ITEM).kT = 4.6
        H(ITEM).TorqueRating = 83 'kip-ft
        H(ITEM).Fy = 65 'ksi
        H(ITEM).Fu = 80 'ksi
        H(ITEM).I = PipeI(H(ITEM).Dp, H(ITEM).Tp, MOD_3D_Project.Project3D.GeneralInfo.RoundDX) 'in4
        H(ITEM).Sxx = PipeSxx(H(ITEM).Dp, H(ITEM).Tp, MOD_3D_Project.Project3D.GeneralInfo.RoundSX) 'in3
        H(ITEM).Zxx = PipeZ(H(ITEM).Dp, H(ITEM).Tp, MOD_3D_Project.Project3D.GeneralInfo.RoundSX) 'in3
        H(ITEM).r = Math.Round(Math.Sqrt(H(ITEM).I / H(ITEM).A), MOD_3D_Project.Project3D.GeneralInfo.RoundA) 'in
        H(ITEM).J = PipeJ(H(ITEM).Dp, H(ITEM).Tp, MOD_3D_Project.Project3D.GeneralInfo.RoundIX) 'in4
        ' 83 × 4.6 = 381.8, rounded to 382.
        H(ITEM).Ty = Math.Round(H(ITEM).TorqueRating * H(ITEM).kT, 0) ' kip-ft
        H(ITEM).Tplastic = Math.Round(H(ITEM).Ty * 80 / 65, 1) ' kip-ft
        '
        ReDim H(ITEM).MyPlates(0)
        H(ITEM).MyPlates(0) = New Helical_Plate
        H(ITEM).UseDifferentPlates = False
        H(ITEM).MyPlates(0).Dh = 12 'in 
        H(ITEM).MyPlates(0).Th = 0.5 'in
        H(ITEM).MyPlates(0).AhelixEffective = 0.74 'in2
        H(ITEM).MyPlates(0).Qs = 128 'kips
        H(ITEM).MyPlates(0).QsAll = 64 'kips
        H(ITEM).MyPlates(0).S = 3 * H(ITEM).MyPlates(0).Dh / 12
        ' The finishing pass takes its bound from ModMain.HelicalAnchors, not from H. When the
        ' caller passes that same array ByRef, the ReDim above has just made it 0 to 17, and the
        ' pass visits every entry.
        For K = 0 To ModMain.HelicalAnchors.GetUpperBound(0)
            ' Ultimate axial capacity is area times tensile strength. Entry 4 gives 1.129 × 80 ≈
            ' 90.3 kips.
            H(K).QuT = H(K).A * H(K).Fu
            ' This replaces every typed Qshaft with area times yield strength. Entry 0 gives 1.304
            ' × 60 = 78.24 kips, and entry 16 gives about 7.601 × 65 ≈ 494.1 kips.
            H(K).Qshaft = H(K).A * H(K).Fy
            ' One helix per anchor matches the single plate each entry was given. MyPlates(0) is
            ' the only plate this pass touches.
            H(K).Nhelix = 1 'number of helices
            ' Pitch is written only here, after every plate exists, because none of the plate
            ' blocks above sets it.
            H(K).MyPlates(0).Pitch = 3 '3 inches
            H(K).InitialOffset = 0.5 'in
            ' Steel elastic modulus in ksi, the same for every entry.
            H(K).E = 29000 'ksi
        Next K
        ' Every value above is in inches, kips, ksi and kip-ft. MyU = 1 asks for that system, so
        ' the array is returned unchanged.
        If MyU = 1 Then Exit Sub 'no unit conversion is needed
        'convert units
        Dim MyConvertor As UnitConversions.UnitConversion = ModMain.DetermineUnitConvertor(UnitConvert(0), UnitConvert(MyU - 1))
        ' Conversion runs only after the finishing pass, so QuT, Qshaft, E, InitialOffset and
        ' pitch are already set on each entry when ModifyUnits receives it.
        For K = 0 To ModMain.HelicalAnchors.GetUpperBound(0)
            H(K).ModifyUnits(MyConvertor, True)
        Next K
    End Sub

End Module
