/*
 * Declares a managed view of a COM interface that groups design parameters for a member: buckling
 * diagrams and length coefficients in Y and Z, a lateral-buckling type, per-flange
 * lateral-buckling coefficient objects with double overrides, slenderness and moment factor
 * objects with double overrides, a ratio and an integer setting. No member has a managed body, so
 * every get and set is forwarded by the runtime to the COM object the caller already holds. This
 * file keeps no state of its own. Object-typed properties hand out and accept other COM
 * interfaces, while the double and int properties pass plain values through.
 */
namespace RobotOM
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// The Guid is the identity the runtime asks the COM object for when this interface is
    /// requested, so changing it breaks the binding. TypeLibType 0x1040 combines the dual and
    /// dispatchable flags of TypeLibTypeFlags, so members can be reached both through the vtable
    /// and by DispId. Because vtable calls bind by slot, the declaration order of the properties
    /// below must stay as it is: inserting or moving one shifts every later slot.
    /// </summary>
    [ComImport, Guid("67C95BD2-1E0D-4E0E-BA06-D45250C932CA"), TypeLibType(0x1040)]
    public interface IRDimMembParamsBS59
    {
        /// <summary>
        /// Getter and setter share one DispId, and each property's DispId is two above the one
        /// before it; late-bound callers depend on these exact values. The setter marshals the
        /// assigned object as a COM interface pointer.
        /// </summary>
        [DispId(0x60020000)]
        IRDimBuckDiagramBS59 BucklingDiagramY { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020000)] get; [param: In, MarshalAs(UnmanagedType.Interface)] [DispId(0x60020000)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] set; }

        [DispId(0x60020002)]
        IRDimBuckDiagramBS59 BucklingDiagramZ { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020002)] get; [param: In, MarshalAs(UnmanagedType.Interface)] [DispId(0x60020002)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] set; }

        /// <summary>
        /// A plain double passed through unchanged: nothing here checks its range. A negative or
        /// zero coefficient reaches the COM object exactly as given, and whatever happens to it
        /// then is not visible in this declaration.
        /// </summary>
        [DispId(0x60020004)]
        double BuckLengthCoeffY { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020004)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020004)] [param: In] set; }

        [DispId(0x60020006)]
        double BuckLengthCoeffZ { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020006)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020006)] [param: In] set; }

        [DispId(0x60020008)]
        IRDimLaterBuckTypeBS59 LatBuckType { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020008)] get; [param: In, MarshalAs(UnmanagedType.Interface)] [DispId(0x60020008)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] set; }

        /// <summary>
        /// Lower- and upper-flange settings come in pairs. This property and the next are
        /// object-typed coefficient diagrams, and further down a double with a UserDef prefix
        /// exists for each flange. Beyond the names, the code shows no link between an object
        /// property and its double.
        /// </summary>
        [DispId(0x6002000a)]
        IRDimLatBuckLengthCoefDiagramBS59 LatBuckLengthCoef_LowFlan { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6002000a)] get; [param: In, MarshalAs(UnmanagedType.Interface)] [DispId(0x6002000a)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] set; }

        [DispId(0x6002000c)]
        IRDimLatBuckLengthCoefDiagramBS59 LatBuckLengthCoef_UppFlan { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6002000c)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6002000c)] [param: In, MarshalAs(UnmanagedType.Interface)] set; }

        [DispId(0x6002000e)]
        double UserDefLatBuckLengthCoef_LowFlan { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6002000e)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6002000e)] [param: In] set; }

        [DispId(0x60020010)]
        double UserDefLatBuckLengthCoef_UppFlan { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020010)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020010)] [param: In] set; }

        /// <summary>
        /// The slenderness correction and both moment factor properties are object-typed, each with
        /// a UserDef double counterpart declared after them. Setting one does not touch the other
        /// on the managed side, because both simply forward to the COM object.
        /// </summary>
        [DispId(0x60020012)]
        IRDimSlendCorrectionDiagramBS59 SlendCorrectionFactor_n { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020012)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020012)] [param: In, MarshalAs(UnmanagedType.Interface)] set; }

        [DispId(0x60020014)]
        IRDimEqUniformMomentDiagramBS59 EqMomentFactor_my { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020014)] get; [param: In, MarshalAs(UnmanagedType.Interface)] [DispId(0x60020014)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] set; }

        [DispId(0x60020016)]
        IRDimEqUniformMomentDiagramBS59 EqMomentFactor_mz { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020016)] get; [param: In, MarshalAs(UnmanagedType.Interface)] [DispId(0x60020016)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] set; }

        [DispId(0x60020018)]
        double UserDefSlendCorrectionFactor_n { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020018)] get; [param: In] [DispId(0x60020018)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] set; }

        [DispId(0x6002001a)]
        double UserDefEqMomentFactor_my { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6002001a)] get; [param: In] [DispId(0x6002001a)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] set; }

        [DispId(0x6002001c)]
        double UserDefEqMomentFactor_mz { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6002001c)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6002001c)] [param: In] set; }

        [DispId(0x6002001e)]
        double Ae_per_Ag_ratio { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6002001e)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6002001e)] [param: In] set; }

        /// <summary>
        /// The value crosses as a 32-bit int with no enum attached, so the set of accepted values
        /// is not defined in this declaration.
        /// </summary>
        [DispId(0x60020020)]
        int UnidirectionalBendigPipes { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020020)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020020)] [param: In] set; }
    }
}
