/*
 * Declares a read-only COM interface through which .NET code reads 52 double-valued results from a
 * COM object that implements it. A caller gets an instance by casting a runtime-callable wrapper
 * to this interface, which makes the runtime query the object for the interface identified by the
 * Guid attribute; if the object does not support it, the cast throws InvalidCastException. Each
 * property has only a getter, whose body the runtime supplies, so no value here is computed in
 * managed code. Calls go either through the vtable, in declaration order, or by dispatch ID for
 * late binding, and the IDs run consecutively in that same order.
 */
namespace RobotOM
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// IRDimCodeResAS41_2
    /// </summary>
    [ComImport, Guid("C1442256-43F2-4D62-9CD2-0C5E3F113AF1"), TypeLibType((short) 0x1040)]
    public interface IRDimCodeResAS41_2
    {
        /// <summary>
        /// First member. With ComImport the runtime maps each getter to a vtable slot by its
        /// position in this declaration, after the slots the base COM interfaces take. Moving,
        /// inserting or removing a property shifts every later slot, so early-bound calls would
        /// reach a different native method and return its number under the wrong name.
        /// </summary>
        [DispId(0x60020000)]
        double SecUppFlangeWidthB { [return: MarshalAs(UnmanagedType.R8)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [DispId(0x60020000)] get; }

        /// <summary>
        /// The DispId on the property and the one on its getter carry the same value. Late-bound
        /// callers find a member by that number alone, so both copies must match the ID the COM
        /// object itself assigns to the member.
        /// </summary>
        [DispId(0x60020001)]
        double SecLowFlangeWidthB2 { [return: MarshalAs(UnmanagedType.R8)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [DispId(0x60020001)] get; }

        /// <summary>
        /// MarshalAs R8 declares an 8-byte floating-point return, the same layout as double. The
        /// value therefore crosses the COM boundary without conversion or rounding.
        /// </summary>
        [DispId(0x60020002)]
        double SecHightD { [return: MarshalAs(UnmanagedType.R8)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [DispId(0x60020002)] get; }

        /// <summary>
        /// No setter is declared here or on any other member. Assigning to any of these properties
        /// fails at compile time, so callers can only read results the COM object has produced.
        /// </summary>
        [DispId(0x60020003)]
        double SecWebHightH { [return: MarshalAs(UnmanagedType.R8)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [DispId(0x60020003)] get; }

        [DispId(0x60020004)]
        double SecWebThickTW { [return: MarshalAs(UnmanagedType.R8)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [DispId(0x60020004)] get; }

        [DispId(0x60020005)]
        double SecUppFlangeThickT { [return: MarshalAs(UnmanagedType.R8)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [DispId(0x60020005)] get; }

        [DispId(0x60020006)]
        double SecLowFlangeThickT2 { [return: MarshalAs(UnmanagedType.R8)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [DispId(0x60020006)] get; }

        /// <summary>
        /// Dispatch IDs are the base 0x60020000 plus the member's zero-based position. This is the
        /// eighth member, so its ID is 0x60020000 + 7 = 0x60020007.
        /// </summary>
        [DispId(0x60020007)]
        double SecUppFlangeLocSlendX { [return: MarshalAs(UnmanagedType.R8)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [DispId(0x60020007)] get; }

        [DispId(0x60020008)]
        double SecLowFlangeLocSlendX2 { [return: MarshalAs(UnmanagedType.R8)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [DispId(0x60020008)] get; }

        [DispId(0x60020009)]
        double SecWebLocSlendY { [return: MarshalAs(UnmanagedType.R8)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [DispId(0x60020009)] get; }

        [DispId(0x6002000a)]
        double SecWebLocSlendY2 { [return: MarshalAs(UnmanagedType.R8)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [DispId(0x6002000a)] get; }

        /// <summary>
        /// The interface holds no fields, so every read of a property is a fresh call into the COM
        /// object. Reading the same property twice makes two calls, and the two results can differ
        /// if the object's state changed in between.
        /// </summary>
        [DispId(0x6002000b)]
        double SecNonCmpctFlangeMaxSlendComr { [return: MarshalAs(UnmanagedType.R8)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [DispId(0x6002000b)] get; }

        [DispId(0x6002000c)]
        double SecCmpctFlangeMaxSlendComr { [return: MarshalAs(UnmanagedType.R8)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [DispId(0x6002000c)] get; }

        [DispId(0x6002000d)]
        double SecNonCmpctFlangeMaxSlendBendY { [return: MarshalAs(UnmanagedType.R8)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [DispId(0x6002000d)] get; }

        [DispId(0x6002000e)]
        double SecCmpctFlangeMaxSlendBendY { [return: MarshalAs(UnmanagedType.R8)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [DispId(0x6002000e)] get; }

        [DispId(0x6002000f)]
        double SecNonCmpctFlangeMaxSlendBendZ { [return: MarshalAs(UnmanagedType.R8)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [DispId(0x6002000f)] get; }

        [DispId(0x60020010)]
        double SecCmpctFlangeMaxSlendBendZ { [return: MarshalAs(UnmanagedType.R8)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [DispId(0x60020010)] get; }

        [DispId(0x60020011)]
        double SecNonCmpctWebMaxSlendComr { [return: MarshalAs(UnmanagedType.R8)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [DispId(0x60020011)] get; }

        [DispId(0x60020012)]
        double SecCmpctWebMaxSlendComr { [return: MarshalAs(UnmanagedType.R8)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [DispId(0x60020012)] get; }

        [DispId(0x60020013)]
        double SecNonCmpctWebMaxSlendBendY { [return: MarshalAs(UnmanagedType.R8)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [DispId(0x60020013)] get; }

        [DispId(0x60020014)]
        double SecCmpctWebMaxSlendBendY { [return: MarshalAs(UnmanagedType.R8)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [DispId(0x60020014)] get; }

        [DispId(0x60020015)]
        double SecNonCmpctWebMaxSlendBendZ { [return: MarshalAs(UnmanagedType.R8)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [DispId(0x60020015)] get; }

        [DispId(0x60020016)]
        double SecCmpctWebMaxSlendBendZ { [return: MarshalAs(UnmanagedType.R8)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [DispId(0x60020016)] get; }

        /// <summary>
        /// No member carries PreserveSig. If the COM getter reports a failing HRESULT, the interop
        /// layer throws an exception at the read, typically a COMException, instead of returning a
        /// number.
        /// </summary>
        [DispId(0x60020017)]
        double LatBuckFormFactorKf { [return: MarshalAs(UnmanagedType.R8)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [DispId(0x60020017)] get; }

        [DispId(0x60020018)]
        double LatBuckTwistRestrEffLengthFactor { [return: MarshalAs(UnmanagedType.R8)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [DispId(0x60020018)] get; }

        [DispId(0x60020019)]
        double LatBuckLoadHeightEffLengthFactor { [return: MarshalAs(UnmanagedType.R8)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [DispId(0x60020019)] get; }

        [DispId(0x6002001a)]
        double LatBuckRestraintAgainstRotatFactor { [return: MarshalAs(UnmanagedType.R8)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [DispId(0x6002001a)] get; }

        /// <summary>
        /// Worked ID: 0x6002001b is 0x60020000 + 27, so this property is the 28th member, and it
        /// sits in the 28th getter slot of this interface.
        /// </summary>
        [DispId(0x6002001b)]
        double LatBuckEffLengthLe { [return: MarshalAs(UnmanagedType.R8)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [DispId(0x6002001b)] get; }

        /// <summary>
        /// ShearAreaAwy and ShearAreaAwz sit next to each other in both slot order and ID order
        /// (0x6002001c, 0x6002001d). Swapping the two declarations would swap their slots while
        /// their dispatch IDs stayed unchanged, so early-bound and late-bound callers would then
        /// read different values under the same name.
        /// </summary>
        [DispId(0x6002001c)]
        double ShearAreaAwy { [return: MarshalAs(UnmanagedType.R8)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [DispId(0x6002001c)] get; }

        [DispId(0x6002001d)]
        double ShearAreaAwz { [return: MarshalAs(UnmanagedType.R8)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [DispId(0x6002001d)] get; }

        [DispId(0x6002001e)]
        double LatBuckMomentModifFactorAlfaM { [return: MarshalAs(UnmanagedType.R8)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [DispId(0x6002001e)] get; }

        /// <summary>
        /// The getter passes back whatever double the COM object produces. NaN, infinity, zero or
        /// negative values reach the caller unchanged, because the interface applies no range
        /// check.
        /// </summary>
        [DispId(0x6002001f)]
        double NomSectMomentCapacityMsy { [return: MarshalAs(UnmanagedType.R8)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [DispId(0x6002001f)] get; }

        [DispId(0x60020020)]
        double NomSectMomentCapacityMsz { [return: MarshalAs(UnmanagedType.R8)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [DispId(0x60020020)] get; }

        [DispId(0x60020021)]
        double NomMembMomentCapacityMby { [return: MarshalAs(UnmanagedType.R8)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [DispId(0x60020021)] get; }

        [DispId(0x60020022)]
        double LatBuckWarpingConstantIw { [return: MarshalAs(UnmanagedType.R8)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [DispId(0x60020022)] get; }

        [DispId(0x60020023)]
        double TorsConstantIt { [return: MarshalAs(UnmanagedType.R8)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [DispId(0x60020023)] get; }

        [DispId(0x60020024)]
        double LatBuckRefBuckMomentMoa { [return: MarshalAs(UnmanagedType.R8)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [DispId(0x60020024)] get; }

        [DispId(0x60020025)]
        double LatBuckSlendRedFactorAlfaS { [return: MarshalAs(UnmanagedType.R8)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [DispId(0x60020025)] get; }

        /// <summary>
        /// From here to the end the pattern stays the same: ID 0x60020026 is 0x60020000 + 38, the
        /// 39th member. Nothing in the declaration groups these properties except their position,
        /// so position is the only link between each name and its native slot.
        /// </summary>
        [DispId(0x60020026)]
        double NomShearFlangeYieldCapacityVwy { [return: MarshalAs(UnmanagedType.R8)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [DispId(0x60020026)] get; }

        [DispId(0x60020027)]
        double NomShearWebYieldCapacityVwz { [return: MarshalAs(UnmanagedType.R8)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [DispId(0x60020027)] get; }

        [DispId(0x60020028)]
        double NomShearFlangeCapacityVvy { [return: MarshalAs(UnmanagedType.R8)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [DispId(0x60020028)] get; }

        [DispId(0x60020029)]
        double NomShearWebCapacityVvz { [return: MarshalAs(UnmanagedType.R8)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [DispId(0x60020029)] get; }

        [DispId(0x6002002a)]
        double NomShearFlangeCapacityWithMomVvmy { [return: MarshalAs(UnmanagedType.R8)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [DispId(0x6002002a)] get; }

        [DispId(0x6002002b)]
        double NomShearWebCapacityWithMomVvmz { [return: MarshalAs(UnmanagedType.R8)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [DispId(0x6002002b)] get; }

        [DispId(0x6002002c)]
        double NomShearFlangeBuckCapacityVby { [return: MarshalAs(UnmanagedType.R8)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [DispId(0x6002002c)] get; }

        [DispId(0x6002002d)]
        double NomShearWebBuckCapacityVbz { [return: MarshalAs(UnmanagedType.R8)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [DispId(0x6002002d)] get; }

        /// <summary>
        /// Names ending in y and z come in adjacent pairs, with the y member first, for example
        /// ShearBuckFlangeCoeffAlfavy at 0x6002002e and ShearBuckWebCoeffAlfavz at 0x60020031. Each
        /// value is fetched through its own call, so a caller needing both makes two reads.
        /// </summary>
        [DispId(0x6002002e)]
        double ShearBuckFlangeCoeffAlfavy { [return: MarshalAs(UnmanagedType.R8)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [DispId(0x6002002e)] get; }

        [DispId(0x6002002f)]
        double ShearBuckFlangeTensFieldCoeffAlfady { [return: MarshalAs(UnmanagedType.R8)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [DispId(0x6002002f)] get; }

        [DispId(0x60020030)]
        double ShearBuckFlangeRestrCoeffAlfafy { [return: MarshalAs(UnmanagedType.R8)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [DispId(0x60020030)] get; }

        [DispId(0x60020031)]
        double ShearBuckWebCoeffAlfavz { [return: MarshalAs(UnmanagedType.R8)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [DispId(0x60020031)] get; }

        [DispId(0x60020032)]
        double ShearBuckWebTensFieldCoeffAlfadz { [return: MarshalAs(UnmanagedType.R8)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [DispId(0x60020032)] get; }

        /// <summary>
        /// Last member and highest dispatch ID this declaration names: 0x60020033 is 0x60020000 +
        /// 51, the 52nd property.
        /// </summary>
        [DispId(0x60020033)]
        double ShearBuckWebRestrCoeffAlfafz { [return: MarshalAs(UnmanagedType.R8)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [DispId(0x60020033)] get; }
    }
}
