/*
 * Declares a COM interface that .NET code uses to read values from an object owned by an external
 * COM server. No logic runs here: each getter is forwarded by the runtime-callable wrapper to the
 * COM object, which computes or stores the value. A caller gets that object elsewhere and casts it
 * to this interface, which asks the object for the interface by the Guid below. Every member is
 * read-only, so callers can only read values through it, never set them.
 */
namespace RobotOM;

/// <summary>
/// ComImport tells the runtime that no .NET class implements this interface, so calls go to the COM
/// object. The Guid must equal the identifier the server registers for the interface, or casting a
/// wrapper to this type throws InvalidCastException.
/// </summary>
[System.Runtime.InteropServices.ComImport]
[System.Runtime.InteropServices.Guid("17CD58EF-719B-4EBD-9B44-C929083D0E0E")]
[System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FDual | System.Runtime.InteropServices.TypeLibTypeFlags.FNonExtensible)]
public interface IRDimCodeResLRFD
{
    /// <summary>
    /// DispIds start at 1610743808 and rise by one per property in declaration order, and each
    /// getter repeats its property's id. For early-bound calls, declaration order also fixes the
    /// vtable slots, so inserting, removing or reordering a member moves every later call to the
    /// wrong slot.
    /// </summary>
    [System.Runtime.InteropServices.DispIdAttribute(1610743808)] double BuckSlendY { [System.Runtime.InteropServices.DispIdAttribute(1610743808)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743809)] double BuckSlendZ { [System.Runtime.InteropServices.DispIdAttribute(1610743809)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743810)] double BuckColSlendParamLamcY { [System.Runtime.InteropServices.DispIdAttribute(1610743810)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743811)] double BuckColSlendParamLamcZ { [System.Runtime.InteropServices.DispIdAttribute(1610743811)] get; }
    /// <summary>
    /// The first int-typed slot. The value arrives as a raw 32-bit integer with no conversion, and
    /// the code sets no range for it.
    /// </summary>
    [System.Runtime.InteropServices.DispIdAttribute(1610743812)] int SecFlangeClass { [System.Runtime.InteropServices.DispIdAttribute(1610743812)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743813)] int SecWebClass { [System.Runtime.InteropServices.DispIdAttribute(1610743813)] get; }
    /// <summary>
    /// Values come from the slot, not from the name. A property reads whatever the server returns
    /// for its position, so a misleading name cannot be fixed by renaming alone without also
    /// changing which slot is read.
    /// </summary>
    [System.Runtime.InteropServices.DispIdAttribute(1610743814)] double SecUppUppFlangeLocSlendX1 { [System.Runtime.InteropServices.DispIdAttribute(1610743814)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743815)] double SecLowUppFlangeLocSlendX2 { [System.Runtime.InteropServices.DispIdAttribute(1610743815)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743816)] double SecUppFlangeWidthB { [System.Runtime.InteropServices.DispIdAttribute(1610743816)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743817)] double SecFlangeDepthInMidSpanB1 { [System.Runtime.InteropServices.DispIdAttribute(1610743817)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743818)] double SecLowFlangeDepthB2 { [System.Runtime.InteropServices.DispIdAttribute(1610743818)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743819)] double SecHightD { [System.Runtime.InteropServices.DispIdAttribute(1610743819)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743820)] double SecUppFlangeThickT { [System.Runtime.InteropServices.DispIdAttribute(1610743820)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743821)] double SecUppFlangeThickT2 { [System.Runtime.InteropServices.DispIdAttribute(1610743821)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743822)] double SecWebHightH { [System.Runtime.InteropServices.DispIdAttribute(1610743822)] get; }
    /// <summary>
    /// This member and the next both carry "MembBeg" in their names but sit at different DispIds
    /// and slots, so each returns its own value. Keep both, in this order, even if they look like
    /// duplicates.
    /// </summary>
    [System.Runtime.InteropServices.DispIdAttribute(1610743823)] double SecHightAtMembBegH1 { [System.Runtime.InteropServices.DispIdAttribute(1610743823)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743824)] double SecHightAtMembBegH2 { [System.Runtime.InteropServices.DispIdAttribute(1610743824)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743825)] double SecWebThickTW { [System.Runtime.InteropServices.DispIdAttribute(1610743825)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743826)] double SecFlangeLocSlendX { [System.Runtime.InteropServices.DispIdAttribute(1610743826)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743827)] double SecWebLocSlendX { [System.Runtime.InteropServices.DispIdAttribute(1610743827)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743828)] double LimWidthThickParamKC { [System.Runtime.InteropServices.DispIdAttribute(1610743828)] get; }
    /// <summary>
    /// Every getter here is declared as double or int. The declared type must match the server's
    /// signature for that slot, or the returned bits are read as the wrong type.
    /// </summary>
    [System.Runtime.InteropServices.DispIdAttribute(1610743829)] double RedFactForSlendCompElemQ { [System.Runtime.InteropServices.DispIdAttribute(1610743829)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743830)] double LatBuckUnbracedLengthLB { [System.Runtime.InteropServices.DispIdAttribute(1610743830)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743831)] double LatBuckBendCoefCB { [System.Runtime.InteropServices.DispIdAttribute(1610743831)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743832)] double LatBuckLimPlastUnbracedLengthLpY { [System.Runtime.InteropServices.DispIdAttribute(1610743832)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743833)] double LatBuckLimPlastUnbracedLengthLpZ { [System.Runtime.InteropServices.DispIdAttribute(1610743833)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743834)] double LatBuckLimUnbracedLengthLrY { [System.Runtime.InteropServices.DispIdAttribute(1610743834)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743835)] double LatBuckLimUnbracedLengthLrZ { [System.Runtime.InteropServices.DispIdAttribute(1610743835)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743836)] double LatBuckLimMomentMrY { [System.Runtime.InteropServices.DispIdAttribute(1610743836)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743837)] double LatBuckLimMomentMrZ { [System.Runtime.InteropServices.DispIdAttribute(1610743837)] get; }
    /// <summary>
    /// Each property read is a separate call across the COM boundary, not a cached field. Reading
    /// the same property repeatedly inside a loop repeats the call, so copy the value to a local
    /// first.
    /// </summary>
    [System.Runtime.InteropServices.DispIdAttribute(1610743838)] double StrengthAxTensPT { [System.Runtime.InteropServices.DispIdAttribute(1610743838)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743839)] double StrengthAxCompPA { [System.Runtime.InteropServices.DispIdAttribute(1610743839)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743840)] double StrengthAxTensCompPn { [System.Runtime.InteropServices.DispIdAttribute(1610743840)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743841)] double StrengthShearVnY { [System.Runtime.InteropServices.DispIdAttribute(1610743841)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743842)] double StrengthShearVnZ { [System.Runtime.InteropServices.DispIdAttribute(1610743842)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743843)] double StrengthFlexMnY { [System.Runtime.InteropServices.DispIdAttribute(1610743843)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743844)] double StrengthFlexMnZ { [System.Runtime.InteropServices.DispIdAttribute(1610743844)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743845)] double PlastBendMomMpY { [System.Runtime.InteropServices.DispIdAttribute(1610743845)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743846)] double PlastBendMomMpZ { [System.Runtime.InteropServices.DispIdAttribute(1610743846)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743847)] double CritElastMomMcrY { [System.Runtime.InteropServices.DispIdAttribute(1610743847)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743848)] double CritElastMomMcrZ { [System.Runtime.InteropServices.DispIdAttribute(1610743848)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743849)] double CompResidulStressFR { [System.Runtime.InteropServices.DispIdAttribute(1610743849)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743850)] double CritStressFCR { [System.Runtime.InteropServices.DispIdAttribute(1610743850)] get; }
    /// <summary>
    /// Properties ending in Y and Z come in adjacent pairs with consecutive DispIds, for example
    /// 1610743851 and 1610743852 here. Any replacement member must take the same position.
    /// </summary>
    [System.Runtime.InteropServices.DispIdAttribute(1610743851)] double SecPlastModulusWplY { [System.Runtime.InteropServices.DispIdAttribute(1610743851)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743852)] double SecPlastModulusWplZ { [System.Runtime.InteropServices.DispIdAttribute(1610743852)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743853)] double SecElastModulusWelY { [System.Runtime.InteropServices.DispIdAttribute(1610743853)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743854)] double SecElastModulusWelZ { [System.Runtime.InteropServices.DispIdAttribute(1610743854)] get; }
    /// <summary>
    /// This member and the next both end in "WelYC" but use DispIds 1610743855 and 1610743856, so
    /// they return different slots.
    /// </summary>
    [System.Runtime.InteropServices.DispIdAttribute(1610743855)] double SecCompElastModulusWelYC { [System.Runtime.InteropServices.DispIdAttribute(1610743855)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743856)] double SecTensElastModulusWelYC { [System.Runtime.InteropServices.DispIdAttribute(1610743856)] get; }
    /// <summary>
    /// The last three members use ids 1610743857 to 1610743859. A new member can only be appended
    /// after them, and only if the server's interface has the same slot at that position.
    /// </summary>
    [System.Runtime.InteropServices.DispIdAttribute(1610743857)] double MaxEffRatio { [System.Runtime.InteropServices.DispIdAttribute(1610743857)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743858)] double EffShearRatioY { [System.Runtime.InteropServices.DispIdAttribute(1610743858)] get; }
    [System.Runtime.InteropServices.DispIdAttribute(1610743859)] double EffShearRatioZ { [System.Runtime.InteropServices.DispIdAttribute(1610743859)] get; }
}
