/*
 * Declares a COM-imported interface through which managed code reads 52 double values from an
 * object that lives outside the runtime. Every member is a getter-only property with no managed
 * body: each read is passed by the runtime to the underlying COM object. The interface holds no
 * state of its own, so its properties can be read in any order and as often as needed. A caller
 * gets an instance by casting a COM reference to this type, and each read is then matched to the
 * object by the member's position and its DispId.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace RobotOM
{
    /// <summary>
    /// The Guid is the identifier the runtime asks the underlying object for when a reference is
    /// cast to this interface, so changing it breaks casts of objects that only answer to the
    /// existing identifier.
    /// </summary>
    [Guid("1BEA497F-6E2E-447D-943E-BAD2B381F3F7")]
    [TypeLibType(4160)]
    [ComImport]
    public interface IRDimCodeResNZS34_2
    {
        /// <summary>
        /// DispIds run consecutively from 1610743808, rising by one per property, to 1610743859 on
        /// the last member; late-bound callers dispatch by these numbers rather than by slot, so
        /// each must stay unique and paired with its own property, and the id on the getter matches
        /// the one on the property.
        /// </summary>
        [DispId(1610743808)]
        double SecUppFlangeWidthB { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1610743808)] get; }

        [DispId(1610743809)]
        double SecLowFlangeWidthB2 { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1610743809)] get; }

        [DispId(1610743810)]
        double SecHightD { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1610743810)] get; }

        [DispId(1610743811)]
        double SecWebHightH { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1610743811)] get; }

        [DispId(1610743812)]
        double SecWebThickTW { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1610743812)] get; }

        [DispId(1610743813)]
        double SecUppFlangeThickT { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1610743813)] get; }

        [DispId(1610743814)]
        double SecLowFlangeThickT2 { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1610743814)] get; }

        /// <summary>
        /// Members ending in X, X2, Y and Y2 are separate properties, each with its own slot and
        /// DispId, not indexed views of one stored value.
        /// </summary>
        [DispId(1610743815)]
        double SecUppFlangeLocSlendX { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1610743815)] get; }

        [DispId(1610743816)]
        double SecLowFlangeLocSlendX2 { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1610743816)] get; }

        [DispId(1610743817)]
        double SecWebLocSlendY { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1610743817)] get; }

        [DispId(1610743818)]
        double SecWebLocSlendY2 { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1610743818)] get; }

        /// <summary>
        /// From here to SecCmpctWebMaxSlendBendZ, NonCmpct and Cmpct members alternate in pairs for
        /// Comr, BendY and BendZ, first with Flange and then with Web; this alternation is also the
        /// vtable order.
        /// </summary>
        [DispId(1610743819)]
        double SecNonCmpctFlangeMaxSlendComr { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1610743819)] get; }

        [DispId(1610743820)]
        double SecCmpctFlangeMaxSlendComr { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1610743820)] get; }

        [DispId(1610743821)]
        double SecNonCmpctFlangeMaxSlendBendY { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1610743821)] get; }

        [DispId(1610743822)]
        double SecCmpctFlangeMaxSlendBendY { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1610743822)] get; }

        [DispId(1610743823)]
        double SecNonCmpctFlangeMaxSlendBendZ { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1610743823)] get; }

        [DispId(1610743824)]
        double SecCmpctFlangeMaxSlendBendZ { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1610743824)] get; }

        [DispId(1610743825)]
        double SecNonCmpctWebMaxSlendComr { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1610743825)] get; }

        [DispId(1610743826)]
        double SecCmpctWebMaxSlendComr { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1610743826)] get; }

        [DispId(1610743827)]
        double SecNonCmpctWebMaxSlendBendY { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1610743827)] get; }

        [DispId(1610743828)]
        double SecCmpctWebMaxSlendBendY { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1610743828)] get; }

        [DispId(1610743829)]
        double SecNonCmpctWebMaxSlendBendZ { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1610743829)] get; }

        [DispId(1610743830)]
        double SecCmpctWebMaxSlendBendZ { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1610743830)] get; }

        /// <summary>
        /// The LatBuck members are not contiguous: ShearAreaAwy and ShearAreaAwz sit between them,
        /// and two more LatBuck members come later, so any grouping by name must not be turned into
        /// a reordering.
        /// </summary>
        [DispId(1610743831)]
        double LatBuckFormFactorKf { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1610743831)] get; }

        [DispId(1610743832)]
        double LatBuckTwistRestrEffLengthFactor { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1610743832)] get; }

        [DispId(1610743833)]
        double LatBuckLoadHeightEffLengthFactor { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1610743833)] get; }

        [DispId(1610743834)]
        double LatBuckRestraintAgainstRotatFactor { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1610743834)] get; }

        [DispId(1610743835)]
        double LatBuckEffLengthLe { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1610743835)] get; }

        [DispId(1610743836)]
        double ShearAreaAwy { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1610743836)] get; }

        [DispId(1610743837)]
        double ShearAreaAwz { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1610743837)] get; }

        [DispId(1610743838)]
        double LatBuckMomentModifFactorAlfaM { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1610743838)] get; }

        /// <summary>
        /// The y and z members here and below come in adjacent pairs, y first, each pair taking two
        /// consecutive DispIds.
        /// </summary>
        [DispId(1610743839)]
        double NomSectMomentCapacityMsy { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1610743839)] get; }

        [DispId(1610743840)]
        double NomSectMomentCapacityMsz { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1610743840)] get; }

        [DispId(1610743841)]
        double NomMembMomentCapacityMby { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1610743841)] get; }

        [DispId(1610743842)]
        double LatBuckWarpingConstantIw { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1610743842)] get; }

        [DispId(1610743843)]
        double TorsConstantIt { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1610743843)] get; }

        [DispId(1610743844)]
        double LatBuckRefBuckMomentMoa { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1610743844)] get; }

        [DispId(1610743845)]
        double LatBuckSlendRedFactorAlfaS { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1610743845)] get; }

        /// <summary>
        /// The four Vw, Vv, Vvm and Vb capacity pairs follow in that order, each listing its Flange
        /// member with y before its Web member with z.
        /// </summary>
        [DispId(1610743846)]
        double NomShearFlangeYieldCapacityVwy { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1610743846)] get; }

        [DispId(1610743847)]
        double NomShearWebYieldCapacityVwz { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1610743847)] get; }

        [DispId(1610743848)]
        double NomShearFlangeCapacityVvy { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1610743848)] get; }

        [DispId(1610743849)]
        double NomShearWebCapacityVvz { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1610743849)] get; }

        [DispId(1610743850)]
        double NomShearFlangeCapacityWithMomVvmy { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1610743850)] get; }

        [DispId(1610743851)]
        double NomShearWebCapacityWithMomVvmz { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1610743851)] get; }

        [DispId(1610743852)]
        double NomShearFlangeBuckCapacityVby { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1610743852)] get; }

        [DispId(1610743853)]
        double NomShearWebBuckCapacityVbz { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1610743853)] get; }

        /// <summary>
        /// The Alfa coefficients come as three Flange members with y suffixes followed by the three
        /// matching Web members with z suffixes.
        /// </summary>
        [DispId(1610743854)]
        double ShearBuckFlangeCoeffAlfavy { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1610743854)] get; }

        [DispId(1610743855)]
        double ShearBuckFlangeTensFieldCoeffAlfady { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1610743855)] get; }

        [DispId(1610743856)]
        double ShearBuckFlangeRestrCoeffAlfafy { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1610743856)] get; }

        [DispId(1610743857)]
        double ShearBuckWebCoeffAlfavz { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1610743857)] get; }

        [DispId(1610743858)]
        double ShearBuckWebTensFieldCoeffAlfadz { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1610743858)] get; }

        /// <summary>
        /// Last declared member and highest DispId; a new property placed after it keeps every
        /// earlier slot and id unchanged.
        /// </summary>
        [DispId(1610743859)]
        double ShearBuckWebRestrCoeffAlfafz { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1610743859)] get; }
    }
}
