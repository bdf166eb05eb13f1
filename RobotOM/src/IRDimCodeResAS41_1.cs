/*
 * Declares a second, separate read-only COM interface whose int and double getters return values
 * from a COM object. Reads are forwarded by the runtime exactly as for any ComImport interface,
 * and nothing is kept on the managed side. The interface derives from no other interface shown, so
 * an object must be cast to it on its own. Its DispIds are numbered independently, starting again
 * from 1610743808.
 */
namespace RobotOM
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// This GUID differs from the other interface's, so a successful cast to one says nothing about
    /// whether the object also supports the other. A failed cast throws InvalidCastException.
    /// </summary>
    [ComImport, Guid("ECDF878C-43D4-4E1F-A964-C223A57211AF"), TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    public interface IRDimCodeResAS41_1
    {
        /// <summary>
        /// This interface has 33 properties with DispIds 1610743808 through 1610743840. Declaration
        /// order is the vtable order, so members must stay in this sequence.
        /// </summary>
        [DispId(1610743808)]
        double BuckSlendY { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743808)] get; }
        [DispId(1610743809)]
        double BuckSlendZ { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743809)] get; }
        /// <summary>
        /// The Is members are int, not bool, and return whatever integer the server supplies.
        /// </summary>
        [DispId(1610743810)]
        int IsBucklingY { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743810)] get; }
        [DispId(1610743811)]
        int IsBucklingZ { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743811)] get; }
        [DispId(1610743812)]
        double UsageFactor { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743812)] get; }
        /// <summary>
        /// SecFlangeClass through SectClass are nine int slots, 1610743813 to 1610743821. Their
        /// values are passed through as raw integers with no range check here.
        /// </summary>
        [DispId(1610743813)]
        int SecFlangeClass { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743813)] get; }
        [DispId(1610743814)]
        int SecWebClass { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743814)] get; }
        [DispId(1610743815)]
        int SecFlangeClassCompr { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743815)] get; }
        [DispId(1610743816)]
        int SecWebClassCompr { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743816)] get; }
        [DispId(1610743817)]
        int SecFlangeClassBendY { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743817)] get; }
        [DispId(1610743818)]
        int SecWebClassBendY { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743818)] get; }
        [DispId(1610743819)]
        int SecFlangeClassBendZ { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743819)] get; }
        [DispId(1610743820)]
        int SecWebClassBendZ { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743820)] get; }
        [DispId(1610743821)]
        int SectClass { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743821)] get; }
        [DispId(1610743822)]
        int IsSecModRedNecessary { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743822)] get; }
        /// <summary>
        /// This IsAnyInstability has DispId 1610743823, while the same name in IRDimCodeResANS_3
        /// has 1610743808. Ids belong to their own interface, so an id from one cannot be used to
        /// dispatch on the other.
        /// </summary>
        [DispId(1610743823)]
        int IsAnyInstability { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743823)] get; }
        [DispId(1610743824)]
        int IsPlastAnal { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743824)] get; }
        [DispId(1610743825)]
        int IsAlternMethodPsbl { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743825)] get; }
        [DispId(1610743826)]
        int BuckStressCase { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743826)] get; }
        /// <summary>
        /// From here every member is double. As with the int members, a failing HRESULT from the
        /// getter is raised as an exception rather than returned as a value.
        /// </summary>
        [DispId(1610743827)]
        double YieldStressFy { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743827)] get; }
        [DispId(1610743828)]
        double MinTensStrengthFu { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743828)] get; }
        [DispId(1610743829)]
        double ShearStressFs { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743829)] get; }
        [DispId(1610743830)]
        double ElastModulusE { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743830)] get; }
        [DispId(1610743831)]
        double CapacityFactorFi { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743831)] get; }
        [DispId(1610743832)]
        double SecTorsMomInerIx { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743832)] get; }
        [DispId(1610743833)]
        double SecElastModulusZy { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743833)] get; }
        [DispId(1610743834)]
        double SecElastModulusZz { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743834)] get; }
        [DispId(1610743835)]
        double SecPlastModulusSy { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743835)] get; }
        [DispId(1610743836)]
        double SecPlastModulusSz { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743836)] get; }
        [DispId(1610743837)]
        double SecEffectiveModulusZey { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743837)] get; }
        [DispId(1610743838)]
        double SecEffectiveModulusZez { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743838)] get; }
        [DispId(1610743839)]
        double SecEffectiveAreaSeff { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743839)] get; }
        /// <summary>
        /// SecMinEffectiveAreaSeffMin holds the last slot, 1610743840. A new member belongs after
        /// it and must match the server's interface at that position.
        /// </summary>
        [DispId(1610743840)]
        double SecMinEffectiveAreaSeffMin { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743840)] get; }

    }
}
