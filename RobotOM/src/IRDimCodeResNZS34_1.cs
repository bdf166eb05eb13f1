/*
 * Declares a second read-only COM interface with the same interop pattern as the other one here,
 * but with its own Guid and its own member list. The .NET side holds no state: each getter
 * forwards through the runtime-callable wrapper to the server object, which supplies the value.
 * The members mix int and double slots, and the server reads each call by its position and DispId.
 */
namespace RobotOM;

/// <summary>
/// The Guid differs from the other interface's, so a cast to this type succeeds only on objects
/// whose server exposes this exact identifier.
/// </summary>
[System.Runtime.InteropServices.ComImport]
[System.Runtime.InteropServices.Guid("6E6A646A-2C71-4C33-BF01-FD242872610B")]
[System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FDual | System.Runtime.InteropServices.TypeLibTypeFlags.FNonExtensible)]
public interface IRDimCodeResNZS34_1
{
    /// <summary>
    /// DispIds are scoped to a single interface, so this one reuses the numbers from 1610743808
    /// upward for different members. For example, 1610743810 reads IsBucklingY here but a double in
    /// the other interface.
    /// </summary>
    [System.Runtime.InteropServices.DispIdAttribute(1610743808)] double BuckSlendY { [System.Runtime.InteropServices.DispIdAttribute(1610743808)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743809)] double BuckSlendZ { [System.Runtime.InteropServices.DispIdAttribute(1610743809)] get; }
    /// <summary>
    /// Members named Is... are typed int, not bool, so the runtime applies no bool marshalling.
    /// Callers receive the raw integer, and the code promises no 0 or 1 range.
    /// </summary>
    [System.Runtime.InteropServices.DispIdAttribute(1610743810)] int IsBucklingY { [System.Runtime.InteropServices.DispIdAttribute(1610743810)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743811)] int IsBucklingZ { [System.Runtime.InteropServices.DispIdAttribute(1610743811)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743812)] double UsageFactor { [System.Runtime.InteropServices.DispIdAttribute(1610743812)] get; }
    /// <summary>
    /// The Class members below come in adjacent pairs, ids 1610743813 to 1610743820. Their order
    /// fixes their slots, so reordering any pair swaps the values callers see.
    /// </summary>
    [System.Runtime.InteropServices.DispIdAttribute(1610743813)] int SecFlangeClass { [System.Runtime.InteropServices.DispIdAttribute(1610743813)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743814)] int SecWebClass { [System.Runtime.InteropServices.DispIdAttribute(1610743814)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743815)] int SecFlangeClassCompr { [System.Runtime.InteropServices.DispIdAttribute(1610743815)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743816)] int SecWebClassCompr { [System.Runtime.InteropServices.DispIdAttribute(1610743816)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743817)] int SecFlangeClassBendY { [System.Runtime.InteropServices.DispIdAttribute(1610743817)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743818)] int SecWebClassBendY { [System.Runtime.InteropServices.DispIdAttribute(1610743818)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743819)] int SecFlangeClassBendZ { [System.Runtime.InteropServices.DispIdAttribute(1610743819)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743820)] int SecWebClassBendZ { [System.Runtime.InteropServices.DispIdAttribute(1610743820)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743821)] int SectClass { [System.Runtime.InteropServices.DispIdAttribute(1610743821)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743822)] int IsSecModRedNecessary { [System.Runtime.InteropServices.DispIdAttribute(1610743822)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743823)] int IsAnyInstability { [System.Runtime.InteropServices.DispIdAttribute(1610743823)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743824)] int IsPlastAnal { [System.Runtime.InteropServices.DispIdAttribute(1610743824)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743825)] int IsAlternMethodPsbl { [System.Runtime.InteropServices.DispIdAttribute(1610743825)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743826)] int BuckStressCase { [System.Runtime.InteropServices.DispIdAttribute(1610743826)] get; }
    /// <summary>
    /// The type switches from int to double at this point. Each getter's declared type must match
    /// the server's slot type exactly, or values are misread.
    /// </summary>
    [System.Runtime.InteropServices.DispIdAttribute(1610743827)] double YieldStressFy { [System.Runtime.InteropServices.DispIdAttribute(1610743827)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743828)] double MinTensStrengthFu { [System.Runtime.InteropServices.DispIdAttribute(1610743828)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743829)] double ShearStressFs { [System.Runtime.InteropServices.DispIdAttribute(1610743829)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743830)] double ElastModulusE { [System.Runtime.InteropServices.DispIdAttribute(1610743830)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743831)] double CapacityFactorFi { [System.Runtime.InteropServices.DispIdAttribute(1610743831)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743832)] double SecTorsMomInerIx { [System.Runtime.InteropServices.DispIdAttribute(1610743832)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743833)] double SecElastModulusZy { [System.Runtime.InteropServices.DispIdAttribute(1610743833)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743834)] double SecElastModulusZz { [System.Runtime.InteropServices.DispIdAttribute(1610743834)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743835)] double SecPlastModulusSy { [System.Runtime.InteropServices.DispIdAttribute(1610743835)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743836)] double SecPlastModulusSz { [System.Runtime.InteropServices.DispIdAttribute(1610743836)] get; }
    /// <summary>
    /// Each read is a fresh cross-boundary call whose result depends on the server object's state
    /// at that moment. If a consistent set is needed, read the values together.
    /// </summary>
    [System.Runtime.InteropServices.DispIdAttribute(1610743837)] double SecEffectiveModulusZey { [System.Runtime.InteropServices.DispIdAttribute(1610743837)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743838)] double SecEffectiveModulusZez { [System.Runtime.InteropServices.DispIdAttribute(1610743838)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743839)] double SecEffectiveAreaSeff { [System.Runtime.InteropServices.DispIdAttribute(1610743839)] get; }
    /// <summary>
    /// The final slot, DispId 1610743840. Members can be added only after it, and only when the
    /// server's interface has the same slot.
    /// </summary>
    [System.Runtime.InteropServices.DispIdAttribute(1610743840)] double SecMinEffectiveAreaSeffMin { [System.Runtime.InteropServices.DispIdAttribute(1610743840)] get; }
}
