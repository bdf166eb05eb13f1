namespace RobotOM {
    using System;
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// The interface describes a NZS34:3 Code Results object.
    /// <br />Id: IRDimCodeResNZS34_3
    /// </summary>
    [System.Runtime.InteropServices.ComImport()]
    [System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FDual | System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
    [System.Runtime.InteropServices.Guid("09378D3D-2DC9-4A70-BE0C-387BCE77D589")]
    public interface IRDimCodeResNZS34_3 {
        
        /// <summary>
        /// Property description.
        /// <br />Id: 1610743808
        ///    
        /// <br />Parameters description:
        /// <br />Description: The effective length for lateral torsional buckling in local y axis direction.
        /// <br />Unit type: LENGTH_TYPE
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743808)]
        double BuckEffLengthLY {
            // The interface is a COM import with dual and dispatchable flags, so its members map
            // onto the native vtable in the order they are declared. Adding, removing or
            // reordering any member shifts every later slot and breaks early-bound calls. The
            // DispId on the getter must equal the one on the property, or late-bound lookups
            // through IDispatch resolve to a different member.
            [System.Runtime.InteropServices.DispId(1610743808)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// Property description.
        /// <br />Id: 1610743809
        ///    
        /// <br />Parameters description:
        /// <br />Description: The effective length for lateral torsional buckling in local z axis direction.
        /// <br />Unit type: LENGTH_TYPE
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743809)]
        double BuckEffLengthLZ {
            // The DispIds run one after another from 1610743808 in declaration order. A new member
            // that keeps this pattern must go at the end with the next number, never in between.
            [System.Runtime.InteropServices.DispId(1610743809)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// Property description.
        /// <br />Id: 1610743810
        ///    
        /// <br />Parameters description:
        /// <br />Description: The nominal section capacity for combined compression and bending about member principal y axis.
        /// <br />Unit type: FORCE_TYPE
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743810)]
        double NomSecCapacityComprNs {
            // InternalCall marks the getter as having no managed body. Each read goes through the
            // COM object, so a value read twice may differ if the underlying results change
            // between reads.
            [System.Runtime.InteropServices.DispId(1610743810)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// Property description.
        /// <br />Id: 1610743811
        ///    
        /// <br />Parameters description:
        /// <br />Description: The nominal section capacity for combined compression and bending about member principal z axis.
        /// <br />Unit type: FORCE_TYPE
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743811)]
        double NomSecCapacityComprNsmin {
            // Every property here declares only a getter. The results can be read through this
            // interface but not written, and assigning to a property fails to compile.
            [System.Runtime.InteropServices.DispId(1610743811)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// Property description.
        /// <br />Id: 1610743812
        ///    
        /// <br />Parameters description:
        /// <br />Description: The equivalent slenderness factor for local buckling of the member sect.
        /// <br />Unit type: FACTOR_TYPE
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743812)]
        double BuckComprMembSectConstantAlfaB {
            // Only the bare number crosses the interface. The unit type named in the summary is
            // not carried with it, so callers must attach the unit themselves.
            [System.Runtime.InteropServices.DispId(1610743812)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// Property description.
        /// <br />Id: 1610743813
        ///    
        /// <br />Parameters description:
        /// <br />Description: The section slenderness reduction factor for member flanges about the y axis.
        /// <br />Unit type: FACTOR_TYPE
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743813)]
        double BuckComprMembSlendRedFactorAlfacy {
            // This property and the one after it form a y/z pair with adjacent DispIds. Code that
            // loops over both axes relies on the y member always coming first.
            [System.Runtime.InteropServices.DispId(1610743813)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// Property description.
        /// <br />Id: 1610743814
        ///    
        /// <br />Parameters description:
        /// <br />Description: The section slenderness reduction factor for member flanges about the z axis.
        /// <br />Unit type: FACTOR_TYPE
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743814)]
        double BuckComprMembSlendRedFactorAlfacz {
            [System.Runtime.InteropServices.DispId(1610743814)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// Property description.
        /// <br />Id: 1610743815
        ///    
        /// <br />Parameters description:
        /// <br />Description: The modified compression member slenderness ratio for flexural buckling about axis y.
        /// <br />Unit type: NO_TYPE
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743815)]
        double BuckModifComprMembSlendLambdany {
            // This value is typed NO_TYPE, so no unit applies to it. Treat it as a pure ratio
            // rather than a factor or a length.
            [System.Runtime.InteropServices.DispId(1610743815)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// Property description.
        /// <br />Id: 1610743816
        ///    
        /// <br />Parameters description:
        /// <br />Description: The modified compression member slenderness ratio for flexural buckling about axis z.
        /// <br />Unit type: NO_TYPE
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743816)]
        double BuckModifComprMembSlendLambdanz {
            // This property also has unit type NO_TYPE. It is the z-axis partner of the previous
            // member and keeps the same ordering rule.
            [System.Runtime.InteropServices.DispId(1610743816)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// Property description.
        /// <br />Id: 1610743817
        ///    
        /// <br />Parameters description:
        /// <br />Description: The nominal member capacity in compression with flexural buckling about the member y axis.
        /// <br />Unit type: FORCE_TYPE
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743817)]
        double BuckNomMembCapacityNcy {
            // This value is a FORCE_TYPE capacity. It can be compared with MaxAxialForceNmax only
            // when both are read in the same unit system.
            [System.Runtime.InteropServices.DispId(1610743817)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// Property description.
        /// <br />Id: 1610743818
        ///    
        /// <br />Parameters description:
        /// <br />Description: The nominal member capacity in compression with flexural buckling about the member z axis.
        /// <br />Unit type: FORCE_TYPE
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743818)]
        double BuckNomMembCapacityNcz {
            [System.Runtime.InteropServices.DispId(1610743818)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// Property description.
        /// <br />Id: 1610743819
        ///    
        /// <br />Parameters description:
        /// <br />Description: The nominal section capacity in tension.
        /// <br />Unit type: FORCE_TYPE
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743819)]
        double NomSectTensCapacityNt {
            // This is the tension capacity, also FORCE_TYPE. It sits apart from the compression
            // capacities, so its slot does not follow the y/z pairing.
            [System.Runtime.InteropServices.DispId(1610743819)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// Property description.
        /// <br />Id: 1610743820
        ///    
        /// <br />Parameters description:
        /// <br />Description: The factor for members with holes in the tension flanges.
        /// <br />Unit type: FACTOR_TYPE
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743820)]
        double TensCorrFactorKt {
            // This factor has unit type FACTOR_TYPE and scales a capacity. It is not a force
            // itself.
            [System.Runtime.InteropServices.DispId(1610743820)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// Property description.
        /// <br />Id: 1610743821
        ///    
        /// <br />Parameters description:
        /// <br />Description: The nominal member section moment capacity of the member reduced by axial force about axis y.
        /// <br />Unit type: MOMENT_TYPE
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743821)]
        double NomSectMomRedByAxForceCapacityMry {
            // The capacities from here on are MOMENT_TYPE. They must not be compared directly with
            // the FORCE_TYPE members above.
            [System.Runtime.InteropServices.DispId(1610743821)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// Property description.
        /// <br />Id: 1610743822
        ///    
        /// <br />Parameters description:
        /// <br />Description: The nominal member section moment capacity of the member reduced by axial force about axis z.
        /// <br />Unit type: MOMENT_TYPE
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743822)]
        double NomSectMomRedByAxForceCapacityMrz {
            [System.Runtime.InteropServices.DispId(1610743822)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// Property description.
        /// <br />Id: 1610743823
        ///    
        /// <br />Parameters description:
        /// <br />Description: The nominal in-plane member moment capacity of the member about axis y.
        /// <br />Unit type: MOMENT_TYPE
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743823)]
        double NomInPlaneMembMomCapacityMiy {
            [System.Runtime.InteropServices.DispId(1610743823)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// Property description.
        /// <br />Id: 1610743824
        ///    
        /// <br />Parameters description:
        /// <br />Description: The nominal out-of-plane member moment capacity of the member about axis y.
        /// <br />Unit type: MOMENT_TYPE
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743824)]
        double NomOutOfPlaneMembMomCapacityMoy {
            // This is an out-of-plane capacity, and only the y axis has one in this interface.
            // Code that assumes a z counterpart exists will find no such member.
            [System.Runtime.InteropServices.DispId(1610743824)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// Property description.
        /// <br />Id: 1610743825
        ///    
        /// <br />Parameters description:
        /// <br />Description: The nominal member moment capacity of the member about axis y.
        /// <br />Unit type: MOMENT_TYPE
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743825)]
        double NomMembMomentCapacityMbyo {
            // This member has no z counterpart either. Its slot lies between the y out-of-plane
            // capacity and the z in-plane capacity, and that order must be kept.
            [System.Runtime.InteropServices.DispId(1610743825)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// Property description.
        /// <br />Id: 1610743826
        ///    
        /// <br />Parameters description:
        /// <br />Description: The nominal in-plane member moment capacity of the member about axis z.
        /// <br />Unit type: MOMENT_TYPE
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743826)]
        double NomInPlaneMembMomCapacityMiz {
            [System.Runtime.InteropServices.DispId(1610743826)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// Property description.
        /// <br />Id: 1610743827
        ///    
        /// <br />Parameters description:
        /// <br />Description: The governing nominal member moment capacity about axis y.
        /// <br />Unit type: MOMENT_TYPE
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743827)]
        double NomMinMembMomCapacityComprMcy {
            // The suffix Mcy and the summary describe a compression-side governing capacity. The
            // next member is the tension-side one, and the two sit in adjacent slots.
            [System.Runtime.InteropServices.DispId(1610743827)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// Property description.
        /// <br />Id: 1610743828
        ///    
        /// <br />Parameters description:
        /// <br />Description: The governing nominal section moment capacity about axis y.
        /// <br />Unit type: MOMENT_TYPE
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743828)]
        double NomMinMembMomCapacityTensMty {
            [System.Runtime.InteropServices.DispId(1610743828)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// Property description.
        /// <br />Id: 1610743829
        ///    
        /// <br />Parameters description:
        /// <br />Description: The buckling and flexural modification factor.
        /// <br />Unit type: FACTOR_TYPE
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743829)]
        double GammaFactorFor834 {
            // The name of this member carries a number as it stands. Renaming it on the managed
            // side would not change the DispId, but it would break callers compiled against the
            // old name.
            [System.Runtime.InteropServices.DispId(1610743829)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// Property description.
        /// <br />Id: 1610743830
        ///    
        /// <br />Parameters description:
        /// <br />Description: The bending moment distribution ratio y.
        /// <br />Unit type: FACTOR_TYPE
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743830)]
        double BendMomDistrRatioBetamy {
            // This is a distribution ratio with unit type FACTOR_TYPE. It is paired with the z
            // ratio in the next slot.
            [System.Runtime.InteropServices.DispId(1610743830)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// Property description.
        /// <br />Id: 1610743831
        ///    
        /// <br />Parameters description:
        /// <br />Description: The bending moment distribution ratio z.
        /// <br />Unit type: FACTOR_TYPE
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743831)]
        double BendMomDistrRatioBetamz {
            [System.Runtime.InteropServices.DispId(1610743831)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// Property description.
        /// <br />Id: 1610743832
        ///    
        /// <br />Parameters description:
        /// <br />Description: The section usage factor for section tension capacity.
        /// <br />Unit type: FACTOR_TYPE
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743832)]
        double SecUsageFactorNt {
            // The usage factors start here and run to the end of the interface. Each one is
            // FACTOR_TYPE with no unit.
            [System.Runtime.InteropServices.DispId(1610743832)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// Property description.
        /// <br />Id: 1610743833
        ///    
        /// <br />Parameters description:
        /// <br />Description: The section usage factor for section compression capacity.
        /// <br />Unit type: FACTOR_TYPE
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743833)]
        double SecUsageFactorNc {
            [System.Runtime.InteropServices.DispId(1610743833)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// Property description.
        /// <br />Id: 1610743834
        ///    
        /// <br />Parameters description:
        /// <br />Description: The section moment usage factor about axis y.
        /// <br />Unit type: FACTOR_TYPE
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743834)]
        double SecUsageFactorMy {
            [System.Runtime.InteropServices.DispId(1610743834)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// Property description.
        /// <br />Id: 1610743835
        ///    
        /// <br />Parameters description:
        /// <br />Description: The section moment usage factor about axis z.
        /// <br />Unit type: FACTOR_TYPE
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743835)]
        double SecUsageFactorMz {
            [System.Runtime.InteropServices.DispId(1610743835)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// Property description.
        /// <br />Id: 1610743836
        ///    
        /// <br />Parameters description:
        /// <br />Description: The section moment usage factor for combined bending.
        /// <br />Unit type: FACTOR_TYPE
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743836)]
        double SecUsageFactorMyMz {
            // The suffix MyMz marks a combined-axis result, which is separate from the single-axis
            // factors in the two slots before it.
            [System.Runtime.InteropServices.DispId(1610743836)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// Property description.
        /// <br />Id: 1610743837
        ///    
        /// <br />Parameters description:
        /// <br />Description: The section usage factor for combined bending and axial tension moment capacity about axis y.
        /// <br />Unit type: FACTOR_TYPE
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743837)]
        double SecUsageFactorNMy {
            [System.Runtime.InteropServices.DispId(1610743837)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// Property description.
        /// <br />Id: 1610743838
        ///    
        /// <br />Parameters description:
        /// <br />Description: The section usage factor for combined bending and axial tension moment capacity about axis z.
        /// <br />Unit type: FACTOR_TYPE
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743838)]
        double SecUsageFactorNMz {
            [System.Runtime.InteropServices.DispId(1610743838)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// Property description.
        /// <br />Id: 1610743839
        ///    
        /// <br />Parameters description:
        /// <br />Description: The section usage factor for combined bending and axial tension moment capacity.
        /// <br />Unit type: FACTOR_TYPE
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743839)]
        double SecUsageFactorNMyMz {
            [System.Runtime.InteropServices.DispId(1610743839)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// Property description.
        /// <br />Id: 1610743840
        ///    
        /// <br />Parameters description:
        /// <br />Description: The section shear usage factor in local y axis direction.
        /// <br />Unit type: FACTOR_TYPE
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743840)]
        double SecUsageFactorVy {
            [System.Runtime.InteropServices.DispId(1610743840)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// Property description.
        /// <br />Id: 1610743841
        ///    
        /// <br />Parameters description:
        /// <br />Description: The section shear usage factor in local z axis direction.
        /// <br />Unit type: FACTOR_TYPE
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743841)]
        double SecUsageFactorVz {
            [System.Runtime.InteropServices.DispId(1610743841)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// Property description.
        /// <br />Id: 1610743842
        ///    
        /// <br />Parameters description:
        /// <br />Description: The section shear usage factor for combined shear in local axis directions.
        /// <br />Unit type: FACTOR_TYPE
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743842)]
        double SecUsageFactorVyMz {
            // The name suffix VyMz and the summary, which speaks of combined shear, do not match.
            // The code gives no way to tell which is meant, so go by the DispId when binding late.
            [System.Runtime.InteropServices.DispId(1610743842)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// Property description.
        /// <br />Id: 1610743843
        ///    
        /// <br />Parameters description:
        /// <br />Description: The section usage factor of combined shear, axial tension and torsion.
        /// <br />Unit type: FACTOR_TYPE
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743843)]
        double SecUsageFactorVzMy {
            // The name suffix VzMy and the summary, which speaks of shear, axial tension and
            // torsion, do not match either. Use the DispId when binding late.
            [System.Runtime.InteropServices.DispId(1610743843)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// Property description.
        /// <br />Id: 1610743844
        ///    
        /// <br />Parameters description:
        /// <br />Description: The section usage factor for combined section compression and bending capacity.
        /// <br />Unit type: FACTOR_TYPE
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743844)]
        double BuckUsageFactorNb {
            // The Buck-prefixed usage factors begin at this slot. Their summaries still say
            // "section", so the prefix, not the summary, is the only grouping the code bears out.
            [System.Runtime.InteropServices.DispId(1610743844)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// Property description.
        /// <br />Id: 1610743845
        ///    
        /// <br />Parameters description:
        /// <br />Description: The section buckling usage factor about axis y.
        /// <br />Unit type: FACTOR_TYPE
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743845)]
        double BuckUsageFactorMy {
            [System.Runtime.InteropServices.DispId(1610743845)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// Property description.
        /// <br />Id: 1610743846
        ///    
        /// <br />Parameters description:
        /// <br />Description: The section total buckling usage factor.
        /// <br />Unit type: FACTOR_TYPE
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743846)]
        double BuckUsageFactorMyMz {
            [System.Runtime.InteropServices.DispId(1610743846)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// Property description.
        /// <br />Id: 1610743847
        ///    
        /// <br />Parameters description:
        /// <br />Description: The section usage factor for combined section compression and bending y-axis capacity based on out of plane moment capacity.
        /// <br />Unit type: FACTOR_TYPE
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743847)]
        double BuckUsageFactorNMyo {
            // The suffix o ties this factor to the out-of-plane capacity. The next slot, with the
            // suffix i, holds the in-plane factor, and the two must stay in this order.
            [System.Runtime.InteropServices.DispId(1610743847)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// Property description.
        /// <br />Id: 1610743848
        ///    
        /// <br />Parameters description:
        /// <br />Description: The section usage factor for combined bending and axial tension capacity about axis y.
        /// <br />Unit type: FACTOR_TYPE
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743848)]
        double BuckUsageFactorNMyi {
            [System.Runtime.InteropServices.DispId(1610743848)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// Property description.
        /// <br />Id: 1610743849
        ///    
        /// <br />Parameters description:
        /// <br />Description: The section usage factor for combined bending and axial tension capacity about axis z.
        /// <br />Unit type: FACTOR_TYPE
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743849)]
        double BuckUsageFactorNMzi {
            [System.Runtime.InteropServices.DispId(1610743849)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// Property description.
        /// <br />Id: 1610743850
        ///    
        /// <br />Parameters description:
        /// <br />Description: The section usage factor for combined bending and axial tension capacity.
        /// <br />Unit type: FACTOR_TYPE
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743850)]
        double BuckUsageFactorNMyMz {
            [System.Runtime.InteropServices.DispId(1610743850)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// Property description.
        /// <br />Id: 1610743851
        ///    
        /// <br />Parameters description:
        /// <br />Description: The maximum axial force in member considering combined action.
        /// <br />Unit type: FORCE_TYPE
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743851)]
        double MaxAxialForceNmax {
            // The maximum forces and moments sit between two blocks of usage factors. Reading them
            // by position rather than by name would mix them up.
            [System.Runtime.InteropServices.DispId(1610743851)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// Property description.
        /// <br />Id: 1610743852
        ///    
        /// <br />Parameters description:
        /// <br />Description: The maximum bending moment about axis y in member considering combined action.
        /// <br />Unit type: MOMENT_TYPE
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743852)]
        double MaxBendMomentMymax {
            // This is a MOMENT_TYPE value, unlike the FORCE_TYPE maximum in the slot before it.
            [System.Runtime.InteropServices.DispId(1610743852)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// Property description.
        /// <br />Id: 1610743853
        ///    
        /// <br />Parameters description:
        /// <br />Description: The maximum bending moment about axis z in member considering combined action.
        /// <br />Unit type: MOMENT_TYPE
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743853)]
        double MaxBendMomentMzmax {
            [System.Runtime.InteropServices.DispId(1610743853)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// Property description.
        /// <br />Id: 1610743854
        ///    
        /// <br />Parameters description:
        /// <br />Description: The section usage factor for member slenderness for flexural buckling about y-y axis.
        /// <br />Unit type: FACTOR_TYPE
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743854)]
        double SecUsageFactorMembSlendY {
            // The last three usage factors cover slenderness. They use the Sec prefix even though
            // they follow the Buck block.
            [System.Runtime.InteropServices.DispId(1610743854)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// Property description.
        /// <br />Id: 1610743855
        ///    
        /// <br />Parameters description:
        /// <br />Description: The section usage factor for member slenderness for flexural buckling about z-z axis.
        /// <br />Unit type: FACTOR_TYPE
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743855)]
        double SecUsageFactorMembSlendZ {
            [System.Runtime.InteropServices.DispId(1610743855)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// Property description.
        /// <br />Id: 1610743856
        ///    
        /// <br />Parameters description:
        /// <br />Description: The section usage factor for member slenderness for web in shear.
        /// <br />Unit type: FACTOR_TYPE
        /// </summary>
        [System.Runtime.InteropServices.DispId(1610743856)]
        double SecUsageFactorWebSlend {
            // This is the final slot, holding the highest DispId, 1610743856. Any new member
            // belongs after it with 1610743857.
            [System.Runtime.InteropServices.DispId(1610743856)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
    }
}
