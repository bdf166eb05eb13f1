/*
 * Declares a read-only COM interop view over double-valued results held by an external COM object,
 * so managed code never computes these numbers and only reads them through parameterless getters
 * that the runtime routes to the native object. A caller gets an instance by casting a COM object
 * that implements this interface ID, then reads whichever properties it needs, since the interface
 * itself imposes no call order.
 */
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
namespace RobotOM {
	#region IRDimCodeResAS41_3
	/// <summary>
	/// ComImport with the Guid below marks this as a description of an existing COM interface
	/// rather than a .NET-defined one, and the Guid must equal the native interface ID, or casting
	/// a COM object to this type fails with InvalidCastException.
	/// </summary>
	[ComImport()]
	[TypeLibType(4160)]
	[Guid("50D2F6EF-5E4C-4E6E-94F5-64DFBBE56604")]
	public interface IRDimCodeResAS41_3
	{
		/// <summary>
		/// DispIds start at 1610743808 and rise by one per property in declaration order, and
		/// late-bound IDispatch callers address members by these numbers, so each must stay unique
		/// and match the COM type's own IDs.
		/// </summary>
		[DispId(1610743808)]
		double BuckEffLengthLY{[MethodImpl(MethodImplOptions.InternalCall)] get;}
		[DispId(1610743809)]
		double BuckEffLengthLZ{[MethodImpl(MethodImplOptions.InternalCall)] get;}
		[DispId(1610743810)]
		double NomSecCapacityComprNs{[MethodImpl(MethodImplOptions.InternalCall)] get;}
		[DispId(1610743811)]
		double NomSecCapacityComprNsmin{[MethodImpl(MethodImplOptions.InternalCall)] get;}
		[DispId(1610743812)]
		double BuckComprMembSectConstantAlfaB{[MethodImpl(MethodImplOptions.InternalCall)] get;}
		[DispId(1610743813)]
		double BuckComprMembSlendRedFactorAlfacy{[MethodImpl(MethodImplOptions.InternalCall)] get;}
		[DispId(1610743814)]
		double BuckComprMembSlendRedFactorAlfacz{[MethodImpl(MethodImplOptions.InternalCall)] get;}
		[DispId(1610743815)]
		double BuckModifComprMembSlendLambdany{[MethodImpl(MethodImplOptions.InternalCall)] get;}
		[DispId(1610743816)]
		double BuckModifComprMembSlendLambdanz{[MethodImpl(MethodImplOptions.InternalCall)] get;}
		[DispId(1610743817)]
		double BuckNomMembCapacityNcy{[MethodImpl(MethodImplOptions.InternalCall)] get;}
		[DispId(1610743818)]
		double BuckNomMembCapacityNcz{[MethodImpl(MethodImplOptions.InternalCall)] get;}
		[DispId(1610743819)]
		double NomSectTensCapacityNt{[MethodImpl(MethodImplOptions.InternalCall)] get;}
		[DispId(1610743820)]
		double TensCorrFactorKt{[MethodImpl(MethodImplOptions.InternalCall)] get;}
		[DispId(1610743821)]
		double NomSectMomRedByAxForceCapacityMry{[MethodImpl(MethodImplOptions.InternalCall)] get;}
		[DispId(1610743822)]
		double NomSectMomRedByAxForceCapacityMrz{[MethodImpl(MethodImplOptions.InternalCall)] get;}
		[DispId(1610743823)]
		double NomInPlaneMembMomCapacityMiy{[MethodImpl(MethodImplOptions.InternalCall)] get;}
		[DispId(1610743824)]
		double NomOutOfPlaneMembMomCapacityMoy{[MethodImpl(MethodImplOptions.InternalCall)] get;}
		[DispId(1610743825)]
		double NomMembMomentCapacityMbyo{[MethodImpl(MethodImplOptions.InternalCall)] get;}
		[DispId(1610743826)]
		double NomInPlaneMembMomCapacityMiz{[MethodImpl(MethodImplOptions.InternalCall)] get;}
		[DispId(1610743827)]
		double NomMinMembMomCapacityComprMcy{[MethodImpl(MethodImplOptions.InternalCall)] get;}
		[DispId(1610743828)]
		double NomMinMembMomCapacityTensMty{[MethodImpl(MethodImplOptions.InternalCall)] get;}
		[DispId(1610743829)]
		double GammaFactorFor834{[MethodImpl(MethodImplOptions.InternalCall)] get;}
		[DispId(1610743830)]
		double BendMomDistrRatioBetamy{[MethodImpl(MethodImplOptions.InternalCall)] get;}
		[DispId(1610743831)]
		double BendMomDistrRatioBetamz{[MethodImpl(MethodImplOptions.InternalCall)] get;}
		/// <summary>
		/// The usage-factor getters from here down are plain doubles like the rest, and the
		/// interface attaches no unit, range or validity check to them, so any bounds a caller
		/// relies on come only from the COM object.
		/// </summary>
		[DispId(1610743832)]
		double SecUsageFactorNt{[MethodImpl(MethodImplOptions.InternalCall)] get;}
		[DispId(1610743833)]
		double SecUsageFactorNc{[MethodImpl(MethodImplOptions.InternalCall)] get;}
		[DispId(1610743834)]
		double SecUsageFactorMy{[MethodImpl(MethodImplOptions.InternalCall)] get;}
		[DispId(1610743835)]
		double SecUsageFactorMz{[MethodImpl(MethodImplOptions.InternalCall)] get;}
		[DispId(1610743836)]
		double SecUsageFactorMyMz{[MethodImpl(MethodImplOptions.InternalCall)] get;}
		[DispId(1610743837)]
		double SecUsageFactorNMy{[MethodImpl(MethodImplOptions.InternalCall)] get;}
		[DispId(1610743838)]
		double SecUsageFactorNMz{[MethodImpl(MethodImplOptions.InternalCall)] get;}
		[DispId(1610743839)]
		double SecUsageFactorNMyMz{[MethodImpl(MethodImplOptions.InternalCall)] get;}
		[DispId(1610743840)]
		double SecUsageFactorVy{[MethodImpl(MethodImplOptions.InternalCall)] get;}
		[DispId(1610743841)]
		double SecUsageFactorVz{[MethodImpl(MethodImplOptions.InternalCall)] get;}
		[DispId(1610743842)]
		double SecUsageFactorVyMz{[MethodImpl(MethodImplOptions.InternalCall)] get;}
		[DispId(1610743843)]
		double SecUsageFactorVzMy{[MethodImpl(MethodImplOptions.InternalCall)] get;}
		[DispId(1610743844)]
		double BuckUsageFactorNb{[MethodImpl(MethodImplOptions.InternalCall)] get;}
		[DispId(1610743845)]
		double BuckUsageFactorMy{[MethodImpl(MethodImplOptions.InternalCall)] get;}
		[DispId(1610743846)]
		double BuckUsageFactorMyMz{[MethodImpl(MethodImplOptions.InternalCall)] get;}
		[DispId(1610743847)]
		double BuckUsageFactorNMyo{[MethodImpl(MethodImplOptions.InternalCall)] get;}
		[DispId(1610743848)]
		double BuckUsageFactorNMyi{[MethodImpl(MethodImplOptions.InternalCall)] get;}
		[DispId(1610743849)]
		double BuckUsageFactorNMzi{[MethodImpl(MethodImplOptions.InternalCall)] get;}
		[DispId(1610743850)]
		double BuckUsageFactorNMyMz{[MethodImpl(MethodImplOptions.InternalCall)] get;}
		[DispId(1610743851)]
		double MaxAxialForceNmax{[MethodImpl(MethodImplOptions.InternalCall)] get;}
		[DispId(1610743852)]
		double MaxBendMomentMymax{[MethodImpl(MethodImplOptions.InternalCall)] get;}
		[DispId(1610743853)]
		double MaxBendMomentMzmax{[MethodImpl(MethodImplOptions.InternalCall)] get;}
		[DispId(1610743854)]
		double SecUsageFactorMembSlendY{[MethodImpl(MethodImplOptions.InternalCall)] get;}
		[DispId(1610743855)]
		double SecUsageFactorMembSlendZ{[MethodImpl(MethodImplOptions.InternalCall)] get;}
		/// <summary>
		/// The last DispId is 1610743856, which is 48 above the first and matches the 49 properties
		/// declared, so appending after this member is the only change that leaves every existing
		/// slot and DispId where it was.
		/// </summary>
		[DispId(1610743856)]
		double SecUsageFactorWebSlend{[MethodImpl(MethodImplOptions.InternalCall)] get;}
	}
	#endregion
}
