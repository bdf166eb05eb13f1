/*
 * Declares a read-only COM interface onto a result object that lives outside managed code. It has
 * 65 properties: six typed int and fifty-nine typed double, each with only a getter. The runtime
 * supplies every getter, so each read goes straight into the COM object behind the reference, and
 * nothing is computed, stored or cached on the managed side. The members share no managed state
 * and need no call order, so each read stands alone. DispIds rise by one in declaration order from
 * 1_610_743_808 to 1_610_743_872, following the same order as the vtable slots that early-bound
 * calls use.
 */
namespace RobotOM {
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// ComImport tells the runtime that implementations come from COM. A reference is obtained by
    /// casting a COM object, and the cast succeeds only if the object answers a query for the Guid
    /// below; if the Guid changes, the cast throws InvalidCastException. No InterfaceTypeAttribute
    /// is given, so the interface is treated as dual. Early-bound calls use vtable slots assigned
    /// in declaration order after the three IUnknown and four IDispatch slots. Inserting, removing
    /// or reordering a property therefore shifts every later slot.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("BB9858BB-626E-43AA-8378-ACF2DD29CCDC")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4160)))]
    public interface IRDimCodeResCAN {
        
        /// <summary>
        /// IsBucklingY
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1_610_743_808)]
        int IsBucklingY {
            // Offset 0 in declaration order: DispId 1_610_743_808 + 0 and vtable slot 7 + 0 = 7.
            // The int is returned without conversion, and this interface defines no named values
            // for it, so callers compare raw numbers.
            [System.Runtime.InteropServices.DispIdAttribute(1_610_743_808)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// IsBucklingZ
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1_610_743_809)]
        int IsBucklingZ {
            // Offset 1: DispId 1_610_743_809, slot 8. The Y and Z flags are separate members with
            // adjacent DispIds, so reading both takes two calls into the COM object.
            [System.Runtime.InteropServices.DispIdAttribute(1_610_743_809)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// SectClass
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1_610_743_810)]
        int SectClass {
            // Offset 2, slot 9. This interface declares no enumeration for the returned int, so
            // any meaning attached to particular numbers is outside this type.
            [System.Runtime.InteropServices.DispIdAttribute(1_610_743_810)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// SecFlangeClass
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1_610_743_811)]
        int SecFlangeClass {
            // Offset 3, slot 10, DispId base plus 3. This is one of three int class values
            // declared back to back, each fetched by its own call.
            [System.Runtime.InteropServices.DispIdAttribute(1_610_743_811)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// SecWebClass
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1_610_743_812)]
        int SecWebClass {
            // Offset 4, slot 11. This is the last of the leading int members; every member from
            // offset 5 through offset 59 returns double.
            [System.Runtime.InteropServices.DispIdAttribute(1_610_743_812)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// StressBendUppEdgeMy
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1_610_743_813)]
        double StressBendUppEdgeMy {
            // Offset 5, slot 12, DispId base plus 5: the first double member. A double is
            // blittable, so an early-bound call hands it back without conversion.
            [System.Runtime.InteropServices.DispIdAttribute(1_610_743_813)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// StressBendRgtEdgeMz
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1_610_743_814)]
        double StressBendRgtEdgeMz {
            // Offset 6, slot 13. Its three edge partners sit at offsets 5, 7 and 8, so collecting
            // all four edge values takes four separate calls.
            [System.Runtime.InteropServices.DispIdAttribute(1_610_743_814)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// StressBendLowEdgeMy
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1_610_743_815)]
        double StressBendLowEdgeMy {
            // Offset 7, slot 14, DispId 1_610_743_815. No PreserveSig is set, so a failing HRESULT
            // from the COM getter is raised as an exception rather than returned as a number.
            [System.Runtime.InteropServices.DispIdAttribute(1_610_743_815)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// StressBendLftEdgeMz
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1_610_743_816)]
        double StressBendLftEdgeMz {
            // Offset 8, slot 15. Like every member here it has no setter, so an assignment through
            // this interface does not compile.
            [System.Runtime.InteropServices.DispIdAttribute(1_610_743_816)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// StressComprNc
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1_610_743_817)]
        double StressComprNc {
            // Offset 9, slot 16, DispId base plus 9. Nc here and Nt at offset 10 are independent
            // members, read separately.
            [System.Runtime.InteropServices.DispIdAttribute(1_610_743_817)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// StressTensNt
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1_610_743_818)]
        double StressTensNt {
            // Offset 10, slot 17. No setter exists; adding one would give it its own slot and push
            // every later member's slot down by one.
            [System.Runtime.InteropServices.DispIdAttribute(1_610_743_818)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// StressSteelYieldFy
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1_610_743_819)]
        double StressSteelYieldFy {
            // Offset 11, slot 18, DispId 1_610_743_819. Each read asks the COM object again, so a
            // caller needing the value repeatedly can hold its own copy.
            [System.Runtime.InteropServices.DispIdAttribute(1_610_743_819)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// SecFlangeWidthB
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1_610_743_820)]
        double SecFlangeWidthB {
            // Offset 12, slot 19. This starts the four section dimension values at offsets 12 to
            // 15, each a separate double read.
            [System.Runtime.InteropServices.DispIdAttribute(1_610_743_820)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// SecFlangeThickT
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1_610_743_821)]
        double SecFlangeThickT {
            // Offset 13, slot 20, DispId base plus 13. Late-bound callers reach it by that number
            // through IDispatch and early-bound callers by the slot, so both must stay in step
            // with declaration order.
            [System.Runtime.InteropServices.DispIdAttribute(1_610_743_821)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// SecWebHightH
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1_610_743_822)]
        double SecWebHightH {
            // Offset 14, slot 21. The pattern traced: 1_610_743_808 + 14 = 1_610_743_822 for the
            // DispId, and 7 + 14 = 21 for the slot.
            [System.Runtime.InteropServices.DispIdAttribute(1_610_743_822)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// SecWebThickTW
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1_610_743_823)]
        double SecWebThickTW {
            // Offset 15, slot 22. This is the last of the four section dimensions; three local
            // slenderness values follow at offsets 16 to 18.
            [System.Runtime.InteropServices.DispIdAttribute(1_610_743_823)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// SecUppFlangeLocSlendX
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1_610_743_824)]
        double SecUppFlangeLocSlendX {
            // Offset 16, slot 23, DispId base plus 16. The upper-flange value here and the
            // lower-flange value at offset 17 are separate reads.
            [System.Runtime.InteropServices.DispIdAttribute(1_610_743_824)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// SecLowFlangeLocSlendX2
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1_610_743_825)]
        double SecLowFlangeLocSlendX2 {
            // Offset 17, slot 24. The trailing 2 is part of the name, and this interface has no
            // SecLowFlangeLocSlendX member without it.
            [System.Runtime.InteropServices.DispIdAttribute(1_610_743_825)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// SecWebLocSlendY
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1_610_743_826)]
        double SecWebLocSlendY {
            // Offset 18, slot 25, DispId 1_610_743_826. There is a single web value here, against
            // two flange values at offsets 16 and 17.
            [System.Runtime.InteropServices.DispIdAttribute(1_610_743_826)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// MembSlendLaY
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1_610_743_827)]
        double MembSlendLaY {
            // Offset 19, slot 26. The Y value here and the Z value at offset 20 follow the same
            // Y-then-Z order as the other paired members in this interface.
            [System.Runtime.InteropServices.DispIdAttribute(1_610_743_827)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// MembSlendLaZ
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1_610_743_828)]
        double MembSlendLaZ {
            // Offset 20, slot 27. 1_610_743_808 + 20 = 1_610_743_828 appears on both the property
            // and its getter; when a member is appended, give both the same next number.
            [System.Runtime.InteropServices.DispIdAttribute(1_610_743_828)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// NonDimSlendLamY
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1_610_743_829)]
        double NonDimSlendLamY {
            // Offset 21, slot 28, DispId base plus 21. It is separate from the value at offset 19,
            // so a caller needing both forms makes two calls.
            [System.Runtime.InteropServices.DispIdAttribute(1_610_743_829)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// NonDimSlendLamZ
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1_610_743_830)]
        double NonDimSlendLamZ {
            // Offset 22, slot 29, DispId 1_610_743_830. No range is enforced here: whatever double
            // the COM object returns, NaN or infinity included, passes through unchanged.
            [System.Runtime.InteropServices.DispIdAttribute(1_610_743_830)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// LatBuckLengthLe
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1_610_743_831)]
        double LatBuckLengthLe {
            // Offset 23, slot 30. It is a single value with no Y or Z partner, unlike the pairs on
            // either side of it.
            [System.Runtime.InteropServices.DispIdAttribute(1_610_743_831)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// LatBuckCritMomCoeffOm2
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1_610_743_832)]
        double LatBuckCritMomCoeffOm2 {
            // Offset 24, slot 31, DispId base plus 24. The Om2 coefficient comes before the Om1y
            // and Om1z pair at offsets 25 and 26.
            [System.Runtime.InteropServices.DispIdAttribute(1_610_743_832)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// BuckMomDistrCoeffOm1y
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1_610_743_833)]
        double BuckMomDistrCoeffOm1y {
            // Offset 25, slot 32. Om1y here and Om1z next have adjacent DispIds 1_610_743_833 and
            // 1_610_743_834.
            [System.Runtime.InteropServices.DispIdAttribute(1_610_743_833)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// BuckMomDistrCoeffOm1z
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1_610_743_834)]
        double BuckMomDistrCoeffOm1z {
            // Offset 26, slot 33, closing the Om1 pair. Like every getter here it is marked
            // InternalCall, so there is no managed body to step into when debugging.
            [System.Runtime.InteropServices.DispIdAttribute(1_610_743_834)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// ShearBuckCoeffEndPanelKvy
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1_610_743_835)]
        double ShearBuckCoeffEndPanelKvy {
            // Offset 27, slot 34, DispId base plus 27. The four Kv coefficients run end panel y,
            // end panel z, interior y, interior z across offsets 27 to 30.
            [System.Runtime.InteropServices.DispIdAttribute(1_610_743_835)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// ShearBuckCoeffEndPanelKvz
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1_610_743_836)]
        double ShearBuckCoeffEndPanelKvz {
            // Offset 28, slot 35. This end-panel z value is distinct from the interior-panel z
            // value at offset 30.
            [System.Runtime.InteropServices.DispIdAttribute(1_610_743_836)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// ShearBuckCoeffIntPanelKvy
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1_610_743_837)]
        double ShearBuckCoeffIntPanelKvy {
            // Offset 29, slot 36, DispId 1_610_743_837. This is the interior-panel y value; its
            // end-panel counterpart is at offset 27.
            [System.Runtime.InteropServices.DispIdAttribute(1_610_743_837)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// ShearBuckCoeffIntPanelKvz
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1_610_743_838)]
        double ShearBuckCoeffIntPanelKvz {
            // Offset 30, slot 37. This is the last of the Kv group; the resistance members begin
            // at offset 31.
            [System.Runtime.InteropServices.DispIdAttribute(1_610_743_838)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// TensResistTr
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1_610_743_839)]
        double TensResistTr {
            // Offset 31, slot 38, DispId base plus 31. It is a single tension value with no axis
            // suffix and no partner member.
            [System.Runtime.InteropServices.DispIdAttribute(1_610_743_839)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// ComprResistCry
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1_610_743_840)]
        double ComprResistCry {
            // Offset 32, slot 39. Cry and Crz at offsets 32 and 33 come before their K1 forms at
            // 34 and 35, so code pairing them must go by name, not by neighbouring position.
            [System.Runtime.InteropServices.DispIdAttribute(1_610_743_840)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// ComprResistCrz
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1_610_743_841)]
        double ComprResistCrz {
            // Offset 33, slot 40, DispId 1_610_743_841. If the runtime wrapper has already been
            // released, a read through this reference throws instead of returning a value.
            [System.Runtime.InteropServices.DispIdAttribute(1_610_743_841)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// ComprResistCryK1
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1_610_743_842)]
        double ComprResistCryK1 {
            // Offset 34, slot 41. This is the K1 form of the value at offset 32, read by its own
            // call.
            [System.Runtime.InteropServices.DispIdAttribute(1_610_743_842)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// ComprResistCrzK1
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1_610_743_843)]
        double ComprResistCrzK1 {
            // Offset 35, slot 42, DispId base plus 35. This is the K1 form of the value at offset
            // 33.
            [System.Runtime.InteropServices.DispIdAttribute(1_610_743_843)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// ComprResistCrK0
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1_610_743_844)]
        double ComprResistCrK0 {
            // Offset 36, slot 43. It is a single K0 value with no y or z split, unlike the K1 pair
            // just before it.
            [System.Runtime.InteropServices.DispIdAttribute(1_610_743_844)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// BuckMembEndsCoeffU1y
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1_610_743_845)]
        double BuckMembEndsCoeffU1y {
            // Offset 37, slot 44, DispId 1_610_743_845. U1y here pairs with U1z at offset 38.
            [System.Runtime.InteropServices.DispIdAttribute(1_610_743_845)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// BuckMembEndsCoeffU1z
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1_610_743_846)]
        double BuckMembEndsCoeffU1z {
            // Offset 38, slot 45. Traced: 7 + 38 = 45 and 1_610_743_808 + 38 = 1_610_743_846.
            [System.Runtime.InteropServices.DispIdAttribute(1_610_743_846)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// ShearResistVry
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1_610_743_847)]
        double ShearResistVry {
            // Offset 39, slot 46. Vry and Vrz at offsets 39 and 40 come before the interior-panel
            // forms at 41 and 42.
            [System.Runtime.InteropServices.DispIdAttribute(1_610_743_847)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// ShearResistVrz
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1_610_743_848)]
        double ShearResistVrz {
            // Offset 40, slot 47, DispId base plus 40. This is the z counterpart of offset 39 and
            // a separate call.
            [System.Runtime.InteropServices.DispIdAttribute(1_610_743_848)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// ShearResistIntPanelVry2
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1_610_743_849)]
        double ShearResistIntPanelVry2 {
            // Offset 41, slot 48. This is the interior-panel y form; the trailing 2 is part of the
            // declared name.
            [System.Runtime.InteropServices.DispIdAttribute(1_610_743_849)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// ShearResistIntPanelVrz2
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1_610_743_850)]
        double ShearResistIntPanelVrz2 {
            // Offset 42, slot 49, DispId 1_610_743_850. This is the interior-panel z form, closing
            // the four shear members.
            [System.Runtime.InteropServices.DispIdAttribute(1_610_743_850)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// PlasticModulusWply
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1_610_743_851)]
        double PlasticModulusWply {
            // Offset 43, slot 50. Wply and Wplz at offsets 43 and 44 come before the moment
            // members.
            [System.Runtime.InteropServices.DispIdAttribute(1_610_743_851)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// PlasticModulusWplz
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1_610_743_852)]
        double PlasticModulusWplz {
            // Offset 44, slot 51, DispId base plus 44. This is the z counterpart of offset 43.
            [System.Runtime.InteropServices.DispIdAttribute(1_610_743_852)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// LatBuckCritMomentMcry
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1_610_743_853)]
        double LatBuckCritMomentMcry {
            // Offset 45, slot 52. Mcry here pairs with Mcrz at offset 46.
            [System.Runtime.InteropServices.DispIdAttribute(1_610_743_853)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// LatBuckCritMomentMcrz
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1_610_743_854)]
        double LatBuckCritMomentMcrz {
            // Offset 46, slot 53, DispId 1_610_743_854. This closes the Mcr pair.
            [System.Runtime.InteropServices.DispIdAttribute(1_610_743_854)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// MomentResistMry
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1_610_743_855)]
        double MomentResistMry {
            // Offset 47, slot 54. Moment members run in pairs from offset 47 to 54 (Mr, Me, Mpl,
            // then Mel), each with y before z.
            [System.Runtime.InteropServices.DispIdAttribute(1_610_743_855)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// MomentResistMrz
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1_610_743_856)]
        double MomentResistMrz {
            // Offset 48, slot 55, DispId base plus 48. This is the z counterpart of offset 47.
            [System.Runtime.InteropServices.DispIdAttribute(1_610_743_856)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// LatBuckMomentResistMey
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1_610_743_857)]
        double LatBuckMomentResistMey {
            // Offset 49, slot 56. Mey here pairs with Mez at offset 50.
            [System.Runtime.InteropServices.DispIdAttribute(1_610_743_857)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// LatBuckMomentResistMez
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1_610_743_858)]
        double LatBuckMomentResistMez {
            // Offset 50, slot 57, DispId 1_610_743_858. This closes the Me pair.
            [System.Runtime.InteropServices.DispIdAttribute(1_610_743_858)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// MomentPlastResistMply
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1_610_743_859)]
        double MomentPlastResistMply {
            // Offset 51, slot 58. Mply here pairs with Mplz at offset 52.
            [System.Runtime.InteropServices.DispIdAttribute(1_610_743_859)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// MomentPlastResistMplz
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1_610_743_860)]
        double MomentPlastResistMplz {
            // Offset 52, slot 59, DispId base plus 52. This closes the Mpl pair.
            [System.Runtime.InteropServices.DispIdAttribute(1_610_743_860)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// MomentElastResistMely
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1_610_743_861)]
        double MomentElastResistMely {
            // Offset 53, slot 60. Mely here pairs with Melz at offset 54.
            [System.Runtime.InteropServices.DispIdAttribute(1_610_743_861)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// MomentElastResistMelz
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1_610_743_862)]
        double MomentElastResistMelz {
            // Offset 54, slot 61, DispId 1_610_743_862. This is the last of the moment pairs.
            [System.Runtime.InteropServices.DispIdAttribute(1_610_743_862)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// EfficiencyRatio
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1_610_743_863)]
        double EfficiencyRatio {
            // Offset 55, slot 62. It is a single double; this interface neither limits its range
            // nor compares it with any other member.
            [System.Runtime.InteropServices.DispIdAttribute(1_610_743_863)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// LimitFlanSlendClass3
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1_610_743_864)]
        double LimitFlanSlendClass3 {
            // Offset 56, slot 63, DispId base plus 56. The flange limit is here and the web limit
            // is at offset 57.
            [System.Runtime.InteropServices.DispIdAttribute(1_610_743_864)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// LimitWebSlendClass3
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1_610_743_865)]
        double LimitWebSlendClass3 {
            // Offset 57, slot 64. It pairs with offset 56 but is fetched by its own call.
            [System.Runtime.InteropServices.DispIdAttribute(1_610_743_865)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// EffAreaUnderComprAe
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1_610_743_866)]
        double EffAreaUnderComprAe {
            // Offset 58, slot 65, DispId 1_610_743_866. It is a single double with no axis split.
            [System.Runtime.InteropServices.DispIdAttribute(1_610_743_866)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// WarpingConstantCw
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1_610_743_867)]
        double WarpingConstantCw {
            // Offset 59, slot 66. This is the last double before the int member at offset 60.
            [System.Runtime.InteropServices.DispIdAttribute(1_610_743_867)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// IsAnglesSlendModif
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1_610_743_868)]
        int IsAnglesSlendModif {
            // Offset 60, slot 67, DispId base plus 60. This is the sixth and last int member and
            // sits among doubles, so code walking members by type cannot assume all ints come
            // first.
            [System.Runtime.InteropServices.DispIdAttribute(1_610_743_868)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// BuckLengthY
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1_610_743_869)]
        double BuckLengthY {
            // Offset 61, slot 68. BuckLengthY and BuckLengthZ at offsets 61 and 62 are distinct
            // from LatBuckLengthLe at offset 23.
            [System.Runtime.InteropServices.DispIdAttribute(1_610_743_869)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// BuckLengthZ
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1_610_743_870)]
        double BuckLengthZ {
            // Offset 62, slot 69, DispId 1_610_743_870. This closes the buckling length pair.
            [System.Runtime.InteropServices.DispIdAttribute(1_610_743_870)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// AsymmetryParamBetaX
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1_610_743_871)]
        double AsymmetryParamBetaX {
            // Offset 63, slot 70. It is a single value with an X suffix and has no partner member.
            [System.Runtime.InteropServices.DispIdAttribute(1_610_743_871)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        /// <summary>
        /// ShearFlangesAreaAf
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1_610_743_872)]
        double ShearFlangesAreaAf {
            // Offset 64, slot 71, DispId 1_610_743_872, the highest here. A member appended after
            // it would take slot 72 and DispId 1_610_743_873 without moving any existing slot.
            [System.Runtime.InteropServices.DispIdAttribute(1_610_743_872)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
    }
}
