/*
 * Exposes to managed code a COM interface carrying a member's design parameters: buckling
 * diagrams, coefficients and curve objects for Y and Z, a lateral-buckling type, and per-flange
 * length-coefficient objects with double overrides. It also carries moment-distribution
 * coefficient objects with double overrides, two ratios and an integer setting. Every accessor is
 * runtime-implemented, so reads and writes go straight to the underlying COM object and nothing is
 * cached here. Object-typed properties exchange other COM interfaces, while numeric ones pass
 * plain values.
 */
namespace RobotOM
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// The Guid identifies this interface when the runtime queries the COM object, so it must not
    /// change. TypeLibType 0x1040 combines the dual and dispatchable flags of TypeLibTypeFlags, so
    /// callers can bind through the vtable or by DispId. Vtable binding is positional, so adding,
    /// removing or reordering properties below moves every later slot and misroutes calls.
    /// </summary>
    [ComImport, Guid("CA278783-0862-4A53-8EF5-A3AB1F906EFE"), TypeLibType(0x1040)]
    public interface IRDimMembParamsBS59_2000
    {
        /// <summary>
        /// Getter and setter share one DispId, and the DispIds step by two from property to
        /// property; late-bound callers use these exact numbers. The setter marshals the object as
        /// a COM interface pointer.
        /// </summary>
        [DispId(0x60020000)]
        IRDimBuckDiagramBS59_2000 BucklingDiagramY { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020000)] get; [param: In, MarshalAs(UnmanagedType.Interface)] [DispId(0x60020000)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] set; }

        [DispId(0x60020002)]
        IRDimBuckDiagramBS59_2000 BucklingDiagramZ { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020002)] get; [param: In, MarshalAs(UnmanagedType.Interface)] [DispId(0x60020002)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] set; }

        [DispId(0x60020004)]
        double BuckLengthCoeffY { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020004)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020004)] [param: In] set; }

        [DispId(0x60020006)]
        double BuckLengthCoeffZ { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020006)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020006)] [param: In] set; }

        /// <summary>
        /// Curve objects for each direction, read and assigned like the diagram properties above;
        /// the value crosses the boundary as a COM interface reference.
        /// </summary>
        [DispId(0x60020008)]
        IRDimBuckCurveBS59_2000 BuckCurveY { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020008)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020008)] [param: In] set; }

        [DispId(0x6002000a)]
        IRDimBuckCurveBS59_2000 BuckCurveZ { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6002000a)] get; [param: In] [DispId(0x6002000a)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] set; }

        [DispId(0x6002000c)]
        IRDimLaterBuckTypeBS59_2000 LatBuckType { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6002000c)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6002000c)] [param: In, MarshalAs(UnmanagedType.Interface)] set; }

        /// <summary>
        /// Lower- and upper-flange coefficients come as an object property here and on the next
        /// line, each with a UserDef double declared after them. The names are the only link the
        /// code shows between the two.
        /// </summary>
        [DispId(0x6002000e)]
        IRDimLatBuckLengthCoefDiagramBS59_2000 LatBuckLengthCoef_LowFlan { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6002000e)] get; [param: In, MarshalAs(UnmanagedType.Interface)] [DispId(0x6002000e)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] set; }

        [DispId(0x60020010)]
        IRDimLatBuckLengthCoefDiagramBS59_2000 LatBuckLengthCoef_UppFlan { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020010)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020010)] [param: In, MarshalAs(UnmanagedType.Interface)] set; }

        [DispId(0x60020012)]
        double UserDefLatBuckLengthCoef_LowFlan { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020012)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020012)] [param: In] set; }

        [DispId(0x60020014)]
        double UserDefLatBuckLengthCoef_UppFlan { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020014)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020014)] [param: In] set; }

        /// <summary>
        /// This and the two EqMomentFactor properties share one object type. UserDefLatBuckMltCoef
        /// follows this property directly, and the two UserDefEqMomentFactor doubles follow the
        /// pair. Writing an object property leaves its double untouched on the managed side, since
        /// both only forward to the COM object.
        /// </summary>
        [DispId(0x60020016)]
        IRDimCoefOfMomentDistrDiagramBS59_2000 LatBuckMltCoef { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020016)] get; [param: In, MarshalAs(UnmanagedType.Interface)] [DispId(0x60020016)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] set; }

        [DispId(0x60020018)]
        double UserDefLatBuckMltCoef { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020018)] get; [param: In] [DispId(0x60020018)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] set; }

        [DispId(0x6002001a)]
        IRDimCoefOfMomentDistrDiagramBS59_2000 EqMomentFactor_my { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6002001a)] get; [param: In, MarshalAs(UnmanagedType.Interface)] [DispId(0x6002001a)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] set; }

        [DispId(0x6002001c)]
        IRDimCoefOfMomentDistrDiagramBS59_2000 EqMomentFactor_mz { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6002001c)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6002001c)] [param: In, MarshalAs(UnmanagedType.Interface)] set; }

        [DispId(0x6002001e)]
        double UserDefEqMomentFactor_my { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6002001e)] get; [param: In] [DispId(0x6002001e)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] set; }

        [DispId(0x60020020)]
        double UserDefEqMomentFactor_mz { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020020)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020020)] [param: In] set; }

        /// <summary>
        /// The two ratio properties are plain doubles with no range check here. For example, a
        /// value of 0 or of 1.5 reaches the COM object unchanged.
        /// </summary>
        [DispId(0x60020022)]
        double Ae_per_Ag_ratio { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020022)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020022)] [param: In] set; }

        [DispId(0x60020024)]
        double Avnet_per_Av_ratio { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020024)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020024)] [param: In] set; }

        /// <summary>
        /// An int with no enum attached, so the accepted values are not defined by this
        /// declaration.
        /// </summary>
        [DispId(0x60020026)]
        int HotFinishedPipes { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020026)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020026)] [param: In] set; }
    }
}
