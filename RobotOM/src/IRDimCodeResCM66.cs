/*
 * Declares a COM-imported dual interface through which managed code reads 61 values from a COM
 * object: 58 doubles and 3 ints, each a get-only property. No member has a managed body. The
 * runtime routes every getter to the COM object, either through the vtable slot that its
 * declaration position fixes or, when late-bound, through IDispatch with the DispId written beside
 * it. Callers get the interface by casting a runtime callable wrapper, which queries the object
 * for the GUID below. The interface keeps no managed state and sets no call order, so each read is
 * an independent call into the COM object.
 */
namespace RobotOM {
    using System.Runtime.InteropServices;

    /// <summary>
    /// ComImport tells the runtime that the COM object supplies the implementation. A managed class
    /// cannot meaningfully implement this interface, and instances only ever arrive as wrappers
    /// around COM objects.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FDual | System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
    [System.Runtime.InteropServices.GuidAttribute("4CA26B03-1AC8-11D5-B063-00104B7DBED4")]
    public interface IRDimCodeResCM66 {
        
        /// <summary>
        /// The DispIds start here at 1610743808 and rise by one per property in declaration order.
        /// IsBuckZ has 1610743809, StrsShearY 1610743810, and so on, up to AllowStressRE at
        /// 1610743868, which gives 61 members. Late-bound callers find a member by this number
        /// alone, so it must stay unique and match the COM side.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743808)]
        int IsBuckY {
            // InternalCall leaves the getter without a managed body. For a ComImport interface,
            // the runtime turns the call into a call on the matching COM slot. A dual interface
            // inherits the three IUnknown and four IDispatch methods, so IsBuckY sits in the
            // eighth slot and each later property follows in order.
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispIdAttribute(1610743808)]
            get;
        }
        
        /// <summary>
        /// Declared int, not bool, so the caller receives the raw 32-bit value from the COM object
        /// without conversion. Any test on it has to compare integers.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743809)]
        int IsBuckZ {
            // No PreserveSig is applied. When the COM getter returns a failing HRESULT, the
            // runtime throws an exception, usually COMException, instead of returning a value, so
            // callers that must keep going need to catch it.
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispIdAttribute(1610743809)]
            get;
        }
        
        /// <summary>
        /// A double property maps to an 8-byte floating-point out value on the vtable path and to
        /// an 8-byte real variant on the IDispatch path. Changing the declared type breaks both
        /// paths, because the COM object still writes its own type.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743810)]
        double StrsShearY {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispIdAttribute(1610743810)]
            get;
        }
        
        /// <summary>
        /// Y and Z variants sit next to each other throughout the interface, here with DispIds
        /// 1610743810 and 1610743811. Swapping two declarations would swap their vtable slots, and
        /// early-bound reads would quietly return each other's values.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743811)]
        double StrsShearZ {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispIdAttribute(1610743811)]
            get;
        }
        
        /// <summary>
        /// Each get is a separate call across the COM boundary. A caller that reads the same
        /// property many times inside a loop pays for every call, so a local copy of the value
        /// avoids the repeat cost.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743812)]
        double StrsMax {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispIdAttribute(1610743812)]
            get;
        }
        
        /// <summary>
        /// The property DispId and the accessor DispId carry the same number, 1610743813. If one is
        /// edited, the other has to change with it so that both describe the same member.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743813)]
        double StrsMom {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispIdAttribute(1610743813)]
            get;
        }
        
        /// <summary>
        /// No setter is declared on this or any other property, so nothing can be written to the
        /// COM object through this interface.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743814)]
        double StrsTens {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispIdAttribute(1610743814)]
            get;
        }
        
        [System.Runtime.InteropServices.DispIdAttribute(1610743815)]
        double StrsComp {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispIdAttribute(1610743815)]
            get;
        }
        
        /// <summary>
        /// The four edge properties, StrsUprEdgeMY, StrsRgtEdgeMZ, StrsLowEdgeMY and StrsLftEdgeMZ,
        /// take consecutive DispIds 1610743816 to 1610743819. The Tube group that follows repeats
        /// the same pattern at 1610743820 to 1610743823.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743816)]
        double StrsUprEdgeMY {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispIdAttribute(1610743816)]
            get;
        }
        
        [System.Runtime.InteropServices.DispIdAttribute(1610743817)]
        double StrsRgtEdgeMZ {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispIdAttribute(1610743817)]
            get;
        }
        
        [System.Runtime.InteropServices.DispIdAttribute(1610743818)]
        double StrsLowEdgeMY {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispIdAttribute(1610743818)]
            get;
        }
        
        [System.Runtime.InteropServices.DispIdAttribute(1610743819)]
        double StrsLftEdgeMZ {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispIdAttribute(1610743819)]
            get;
        }
        
        /// <summary>
        /// The Tube counterparts keep the same Upr, Rgt, Low, Lft order as the edge group above.
        /// Keeping the two groups aligned makes it easier to pair each value with its slot when
        /// checking against the COM declaration.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743820)]
        double StrsTubeUprMY {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispIdAttribute(1610743820)]
            get;
        }
        
        [System.Runtime.InteropServices.DispIdAttribute(1610743821)]
        double StrsTubeRgtMZ {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispIdAttribute(1610743821)]
            get;
        }
        
        [System.Runtime.InteropServices.DispIdAttribute(1610743822)]
        double StrsTubeLowMY {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispIdAttribute(1610743822)]
            get;
        }
        
        [System.Runtime.InteropServices.DispIdAttribute(1610743823)]
        double StrsTubeLftMZ {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispIdAttribute(1610743823)]
            get;
        }
        
        /// <summary>
        /// StrsTmp1 and StrsTmp2 are ordinary doubles with DispIds 1610743824 and 1610743825. They
        /// still take up vtable slots, so they must stay in place even if no caller reads them.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743824)]
        double StrsTmp1 {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispIdAttribute(1610743824)]
            get;
        }
        
        [System.Runtime.InteropServices.DispIdAttribute(1610743825)]
        double StrsTmp2 {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispIdAttribute(1610743825)]
            get;
        }
        
        /// <summary>
        /// StrsFinP1 to StrsFinP4 occupy DispIds 1610743826 to 1610743829. The numbered suffix
        /// follows the declaration order, so the slot of StrsFinP3 is two after StrsFinP1.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743826)]
        double StrsFinP1 {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispIdAttribute(1610743826)]
            get;
        }
        
        [System.Runtime.InteropServices.DispIdAttribute(1610743827)]
        double StrsFinP2 {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispIdAttribute(1610743827)]
            get;
        }
        
        [System.Runtime.InteropServices.DispIdAttribute(1610743828)]
        double StrsFinP3 {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispIdAttribute(1610743828)]
            get;
        }
        
        [System.Runtime.InteropServices.DispIdAttribute(1610743829)]
        double StrsFinP4 {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispIdAttribute(1610743829)]
            get;
        }
        
        /// <summary>
        /// The Tube variants of the numbered series follow at 1610743830 to 1610743833. The
        /// unprefixed StrsP1 to StrsP4 come next at 1610743834 to 1610743837, and StrsTubeP1 to
        /// StrsTubeP4 at 1610743838 to 1610743841.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743830)]
        double StrsTubeFinP1 {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispIdAttribute(1610743830)]
            get;
        }
        
        [System.Runtime.InteropServices.DispIdAttribute(1610743831)]
        double StrsTubeFinP2 {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispIdAttribute(1610743831)]
            get;
        }
        
        [System.Runtime.InteropServices.DispIdAttribute(1610743832)]
        double StrsTubeFinP3 {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispIdAttribute(1610743832)]
            get;
        }
        
        [System.Runtime.InteropServices.DispIdAttribute(1610743833)]
        double StrsTubeFinP4 {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispIdAttribute(1610743833)]
            get;
        }
        
        /// <summary>
        /// StrsP1 is DispId 1610743834, which is 26 past the first member. It is therefore the 27th
        /// property and, on the vtable path, sits 26 slots after IsBuckY.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743834)]
        double StrsP1 {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispIdAttribute(1610743834)]
            get;
        }
        
        [System.Runtime.InteropServices.DispIdAttribute(1610743835)]
        double StrsP2 {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispIdAttribute(1610743835)]
            get;
        }
        
        [System.Runtime.InteropServices.DispIdAttribute(1610743836)]
        double StrsP3 {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispIdAttribute(1610743836)]
            get;
        }
        
        [System.Runtime.InteropServices.DispIdAttribute(1610743837)]
        double StrsP4 {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispIdAttribute(1610743837)]
            get;
        }
        
        /// <summary>
        /// All four StrsTube P series members are doubles like their neighbours. A single type
        /// change in the middle of a run would still leave every later slot index unchanged, but
        /// that member's value would be read wrongly.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743838)]
        double StrsTubeP1 {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispIdAttribute(1610743838)]
            get;
        }
        
        [System.Runtime.InteropServices.DispIdAttribute(1610743839)]
        double StrsTubeP2 {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispIdAttribute(1610743839)]
            get;
        }
        
        [System.Runtime.InteropServices.DispIdAttribute(1610743840)]
        double StrsTubeP3 {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispIdAttribute(1610743840)]
            get;
        }
        
        [System.Runtime.InteropServices.DispIdAttribute(1610743841)]
        double StrsTubeP4 {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispIdAttribute(1610743841)]
            get;
        }
        
        /// <summary>
        /// The Buck group begins here at 1610743842 and runs through BuckImpCoefKFZ at 1610743854,
        /// again mostly as Y and Z pairs. BuckCoefK1YZ, at 1610743850, is the single member without
        /// a partner.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743842)]
        double BuckSlendY {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispIdAttribute(1610743842)]
            get;
        }
        
        [System.Runtime.InteropServices.DispIdAttribute(1610743843)]
        double BuckSlendZ {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispIdAttribute(1610743843)]
            get;
        }
        
        /// <summary>
        /// BuckStrsKY and BuckStrsKZ are separate reads. No value in the interface is derived from
        /// another on the managed side, because every number comes directly from the COM object.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743844)]
        double BuckStrsKY {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispIdAttribute(1610743844)]
            get;
        }
        
        [System.Runtime.InteropServices.DispIdAttribute(1610743845)]
        double BuckStrsKZ {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispIdAttribute(1610743845)]
            get;
        }
        
        [System.Runtime.InteropServices.DispIdAttribute(1610743846)]
        double BuckMiY {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispIdAttribute(1610743846)]
            get;
        }
        
        [System.Runtime.InteropServices.DispIdAttribute(1610743847)]
        double BuckMiZ {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispIdAttribute(1610743847)]
            get;
        }
        
        [System.Runtime.InteropServices.DispIdAttribute(1610743848)]
        double BuckCoefKY {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispIdAttribute(1610743848)]
            get;
        }
        
        [System.Runtime.InteropServices.DispIdAttribute(1610743849)]
        double BuckCoefKZ {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispIdAttribute(1610743849)]
            get;
        }
        
        /// <summary>
        /// BuckCoefK1YZ comes before BuckCoefK1Y and BuckCoefK1Z, not after them. The vtable
        /// follows this written order, not alphabetical or pairwise order, so it must not be
        /// rearranged.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743850)]
        double BuckCoefK1YZ {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispIdAttribute(1610743850)]
            get;
        }
        
        [System.Runtime.InteropServices.DispIdAttribute(1610743851)]
        double BuckCoefK1Y {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispIdAttribute(1610743851)]
            get;
        }
        
        [System.Runtime.InteropServices.DispIdAttribute(1610743852)]
        double BuckCoefK1Z {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispIdAttribute(1610743852)]
            get;
        }
        
        [System.Runtime.InteropServices.DispIdAttribute(1610743853)]
        double BuckImpCoefKFY {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispIdAttribute(1610743853)]
            get;
        }
        
        [System.Runtime.InteropServices.DispIdAttribute(1610743854)]
        double BuckImpCoefKFZ {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispIdAttribute(1610743854)]
            get;
        }
        
        /// <summary>
        /// The LTBuck group runs from 1610743855 to 1610743866, 12 members in all. One of them,
        /// LTBuckLowUp, is an int among doubles.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743855)]
        double LTBuckC {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispIdAttribute(1610743855)]
            get;
        }
        
        [System.Runtime.InteropServices.DispIdAttribute(1610743856)]
        double LTBuckD {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispIdAttribute(1610743856)]
            get;
        }
        
        [System.Runtime.InteropServices.DispIdAttribute(1610743857)]
        double LTBuckBeta {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispIdAttribute(1610743857)]
            get;
        }
        
        [System.Runtime.InteropServices.DispIdAttribute(1610743858)]
        double LTBuckB {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispIdAttribute(1610743858)]
            get;
        }
        
        [System.Runtime.InteropServices.DispIdAttribute(1610743859)]
        double LTBuckStrsSigD {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispIdAttribute(1610743859)]
            get;
        }
        
        [System.Runtime.InteropServices.DispIdAttribute(1610743860)]
        double LTBuckLambda0 {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispIdAttribute(1610743860)]
            get;
        }
        
        [System.Runtime.InteropServices.DispIdAttribute(1610743861)]
        double LTBuckCoefKD {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispIdAttribute(1610743861)]
            get;
        }
        
        /// <summary>
        /// LTBuckCoefKD and LTBuckCoefKDorg are two distinct members with DispIds 1610743861 and
        /// 1610743862. Reading one never returns the other's value.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743862)]
        double LTBuckCoefKDorg {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispIdAttribute(1610743862)]
            get;
        }
        
        [System.Runtime.InteropServices.DispIdAttribute(1610743863)]
        double LTBuckCprim {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispIdAttribute(1610743863)]
            get;
        }
        
        [System.Runtime.InteropServices.DispIdAttribute(1610743864)]
        double LTBuckLengthLD {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispIdAttribute(1610743864)]
            get;
        }
        
        /// <summary>
        /// LTBuckLowUp is declared int, the third and last int property after IsBuckY and IsBuckZ.
        /// Its 32-bit type must match the COM signature, because reading it as a double would take
        /// the wrong size and give a meaningless value.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743865)]
        int LTBuckLowUp {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispIdAttribute(1610743865)]
            get;
        }
        
        /// <summary>
        /// LTBuckLengthLDprim follows LTBuckLowUp, not LTBuckLengthLD directly. This order is part
        /// of the slot layout and has to be kept.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743866)]
        double LTBuckLengthLDprim {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispIdAttribute(1610743866)]
            get;
        }
        
        /// <summary>
        /// EffRatio, DispId 1610743867, is a plain double read like the rest. No range is enforced
        /// on the managed side, so callers get whatever value the COM object returns.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743867)]
        double EffRatio {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispIdAttribute(1610743867)]
            get;
        }
        
        /// <summary>
        /// AllowStressRE is the last member, at DispId 1610743868. A new property can only be added
        /// here at the end, with 1610743869, and only if the COM object declares it in the same
        /// position. Inserting one earlier would shift every later slot.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743868)]
        double AllowStressRE {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispIdAttribute(1610743868)]
            get;
        }
    }
}
