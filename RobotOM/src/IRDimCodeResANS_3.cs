/*
 * Declares a read-only COM interface through which a caller reads one set of int and double result
 * values from a COM object. The caller casts that object to this interface, and the runtime then
 * forwards each getter call to the object. Data moves one way only, from the object to the caller.
 * Nothing is computed, cached or stored on the managed side, so every read is a fresh call across
 * the COM boundary, and the declaration imposes no order of calls.
 */
namespace RobotOM
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// Casting a COM object to this interface runs QueryInterface with this GUID. If the object
    /// does not implement an interface with that id, the cast throws InvalidCastException. FDual
    /// together with FDispatchable means the same members can be reached through the vtable or
    /// late-bound through IDispatch by DispId.
    /// </summary>
    [ComImport, Guid("E9A757E2-2EAA-4E5F-B6AA-96918EEF979D"), TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    public interface IRDimCodeResANS_3
    {
        /// <summary>
        /// DispIds run consecutively from 1610743808, one per property, and each id is repeated on
        /// its getter. For a ComImport interface, the declaration order also fixes the vtable
        /// slots. Reordering members, or changing or reusing an id, would send calls to the wrong
        /// member on the server.
        /// </summary>
        [DispId(1610743808)]
        int IsAnyInstability { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743808)] get; }
        /// <summary>
        /// The type is int rather than bool, so the server's integer reaches the caller unchanged.
        /// Nothing in this declaration limits the value to 0 or 1.
        /// </summary>
        [DispId(1610743809)]
        int IsTensFieldActPerm { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743809)] get; }
        /// <summary>
        /// Each property has only a getter, so assigning to it does not compile, and no value can
        /// be sent back to the object through this interface.
        /// </summary>
        [DispId(1610743810)]
        int IsBuckY { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743810)] get; }
        [DispId(1610743811)]
        int IsBuckZ { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743811)] get; }
        /// <summary>
        /// From here most members are double. They are returned as 8-byte floating values with no
        /// scaling or unit conversion in this declaration.
        /// </summary>
        [DispId(1610743812)]
        double CompFlanInerIzc { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743812)] get; }
        /// <summary>
        /// No PreserveSig is applied, so a failing HRESULT from a getter is raised as an exception,
        /// typically COMException, rather than returning a default value.
        /// </summary>
        [DispId(1610743813)]
        double StrengthTorsTn { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743813)] get; }
        /// <summary>
        /// The UtilFactor members fill six consecutive slots, 1610743814 to 1610743819. Inserting a
        /// member among them would shift every slot after it.
        /// </summary>
        [DispId(1610743814)]
        double UtilFactorH11A { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743814)] get; }
        [DispId(1610743815)]
        double UtilFactorH11B { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743815)] get; }
        [DispId(1610743816)]
        double UtilFactorH12A { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743816)] get; }
        [DispId(1610743817)]
        double UtilFactorH12B { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743817)] get; }
        [DispId(1610743818)]
        double UtilFactorH21 { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743818)] get; }
        [DispId(1610743819)]
        double UtilFactorH36 { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743819)] get; }
        [DispId(1610743820)]
        double UtilFactorShear { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743820)] get; }
        /// <summary>
        /// Every property access is a separate call into the COM object. A value read repeatedly is
        /// cheaper to copy into a local than to re-read.
        /// </summary>
        [DispId(1610743821)]
        double RedFactForSlendCompElemQa { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743821)] get; }
        [DispId(1610743822)]
        double RedFactForSlendCompElemQs { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743822)] get; }
        [DispId(1610743823)]
        double WarpingConstCw { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743823)] get; }
        [DispId(1610743824)]
        double MonoSymParamRM { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743824)] get; }
        [DispId(1610743825)]
        double WebPlasFactCompRpc { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743825)] get; }
        [DispId(1610743826)]
        double WebPlasFactTensRpc { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743826)] get; }
        [DispId(1610743827)]
        double BendStrenRedFactRpg { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743827)] get; }
        /// <summary>
        /// Y and Z members sit in adjacent slots, Y first. For example, StrengthFlexYealdMnY is
        /// 1610743828 and StrengthFlexYealdMnZ is 1610743829.
        /// </summary>
        [DispId(1610743828)]
        double StrengthFlexYealdMnY { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743828)] get; }
        [DispId(1610743829)]
        double StrengthFlexYealdMnZ { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743829)] get; }
        [DispId(1610743830)]
        double StrengthFlexLtbMnY { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743830)] get; }
        [DispId(1610743831)]
        double StrengthFlexLtbdMnZ { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743831)] get; }
        [DispId(1610743832)]
        double StrengthFlexFlbMnY { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743832)] get; }
        [DispId(1610743833)]
        double StrengthFlexFlbMnZ { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743833)] get; }
        [DispId(1610743834)]
        double StrengthFlexWlbMnY { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743834)] get; }
        [DispId(1610743835)]
        double StrengthFlexWlbMnZ { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743835)] get; }
        [DispId(1610743836)]
        double StrengthFlexLlbMnY { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743836)] get; }
        [DispId(1610743837)]
        double StrengthFlexLlbMnZ { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743837)] get; }
        [DispId(1610743838)]
        double StrengthFlexLbMnY { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743838)] get; }
        [DispId(1610743839)]
        double StrengthFlexLbMnZ { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743839)] get; }
        [DispId(1610743840)]
        double StrengthFlexTfyMnY { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743840)] get; }
        [DispId(1610743841)]
        double StrengthFlexTfyMnZ { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743841)] get; }
        [DispId(1610743842)]
        double AreaShearY { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743842)] get; }
        [DispId(1610743843)]
        double AreaShearZ { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743843)] get; }
        [DispId(1610743844)]
        double ShearCoefCvY { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743844)] get; }
        [DispId(1610743845)]
        double ShearCoefCvZ { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743845)] get; }
        [DispId(1610743846)]
        double ShearWebBuckCoefKvY { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743846)] get; }
        [DispId(1610743847)]
        double ShearWebBuckCoefKvZ { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743847)] get; }
        /// <summary>
        /// CalcFNum is an int placed between double members at slot 1610743848. Changing its type
        /// would break the marshalling of its own value, and moving it would shift every later
        /// slot.
        /// </summary>
        [DispId(1610743848)]
        int CalcFNum { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743848)] get; }
        [DispId(1610743849)]
        double StressCritLtb { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743849)] get; }
        [DispId(1610743850)]
        double AlwbCompStressFa { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743850)] get; }
        [DispId(1610743851)]
        double AlwbCompStressFbY { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743851)] get; }
        [DispId(1610743852)]
        double AlwbCompStressFbZ { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743852)] get; }
        /// <summary>
        /// StiffGap holds the last id, 1610743853, which gives 46 properties in all. A new member
        /// belongs after it, and only if the server's interface has a matching member at that
        /// position.
        /// </summary>
        [DispId(1610743853)]
        double StiffGap { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1610743853)] get; }
    }
}
