/*
 * Declares a COM-imported interface through which managed code reads and writes member design
 * parameters held by an unmanaged COM object. It covers Y and Z buckling diagrams and length
 * coefficients, lateral buckling settings per flange and per segment, transverse stiffener
 * coordinates, seismic options, and several numeric factors and integer switches. No logic runs on
 * the managed side: every accessor and method is marked InternalCall, so the runtime forwards each
 * call through the interface identified by the Guid to the COM object. Object-typed properties
 * exchange references to other RobotOM COM interfaces, while the stiffener coordinate methods move
 * one indexed double per call.
 */
namespace RobotOM {
    using System;
    using System.Runtime.InteropServices;


/// <summary>
///  The IRDimMembParamsANS interface. 
///  This interface is part of the RobotOM class library. 
///  </summary>
    [ComImport()]
    [Guid("0B6E95CC-22E6-4D0E-A95F-FE86A321F9D3")]
    [TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual)]
    public interface IRDimMembParamsANS {
        #region IRDimMembParamsANS Members

        /// <summary>
        ///  IRDimBuckDiagramANS
        /// </summary>
        [DispId(0x60020000)]
        IRDimBuckDiagramANS BucklingDiagramY {
            // The getter and setter carry the same DispId, so late-bound callers reach both
            // through one dispatch identifier and differ only in whether they read or write. Keep
            // 0x60020000 on both accessors, because it has to match the identifier the COM type
            // exposes.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(0x60020000)]
            get;
            // [param: In()] marks the assigned interface reference as passed into the COM object
            // only, so nothing comes back through the setter's argument.
            [param: In()]
            [DispId(0x60020000)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            set;
        }

        /// <summary>
        ///  IRDimBuckDiagramANS
        /// </summary>
        [DispId(0x60020002)]
        IRDimBuckDiagramANS BucklingDiagramZ {
            // The interface has no InterfaceType attribute, so the runtime treats it as dual and
            // gives each accessor a vtable slot in declaration order. Moving this property, or
            // dropping one of its accessors, would shift every later slot and send early-bound
            // calls to the wrong member.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(0x60020002)]
            get;
            [param: In()]
            [DispId(0x60020002)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            set;
        }

        /// <summary>
        ///  double
        /// </summary>
        [DispId(0x60020004)]
        double BuckLenghtCoeffY {
            // The double is passed by value in both directions. The managed declaration places no
            // limit on its value, so whatever is assigned reaches the COM object as is.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(0x60020004)]
            get;
            // This setter, like every double setter here, is marked In only, so the assigned value
            // travels one way and the getter is needed to read it back.
            [param: In()]
            [DispId(0x60020004)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            set;
        }

        /// <summary>
        ///  double
        /// </summary>
        [DispId(0x60020006)]
        double BuckLenghtCoeffZ {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(0x60020006)]
            get;
            [param: In()]
            [DispId(0x60020006)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            set;
        }

        /// <summary>
        ///  int
        /// </summary>
        [DispId(0x60020008)]
        int LatBuck {
            // LatBuck is exchanged as a 32-bit int rather than a bool, so the declaration does not
            // restrict it to 0 and 1 and any int set is passed through.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(0x60020008)]
            get;
            [param: In()]
            [DispId(0x60020008)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            set;
        }

        /// <summary>
        ///  IRDimLatBuckCoefDiagramANS
        /// </summary>
        [DispId(0x6002000A)]
        IRDimLatBuckCoefDiagramANS LatBuckCoef_UppFlan {
            // This flange diagram uses the IRDimLatBuckCoefDiagramANS type, which differs from the
            // IRDimBuckDiagramANS type used by the Y and Z buckling diagrams, so the compiler
            // keeps the two kinds of diagram apart.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(0x6002000A)]
            get;
            [param: In()]
            [DispId(0x6002000A)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            set;
        }

        /// <summary>
        ///  IRDimLatBuckCoefDiagramANS
        /// </summary>
        [DispId(0x6002000C)]
        IRDimLatBuckCoefDiagramANS LatBuckCoef_LowFlan {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(0x6002000C)]
            get;
            [param: In()]
            [DispId(0x6002000C)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            set;
        }

        /// <summary>
        ///  double
        /// </summary>
        [DispId(0x6002000E)]
        double UserDefLatBuckCoef_UppFlan {
            // This scalar double is a separate dispatch member (0x6002000E) from the upper-flange
            // diagram (0x6002000A). In this declaration, setting one does not pass through the
            // other.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(0x6002000E)]
            get;
            [param: In()]
            [DispId(0x6002000E)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            set;
        }

        /// <summary>
        ///  double
        /// </summary>
        [DispId(0x60020010)]
        double UserDefLatBuckCoef_LowFlan {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(0x60020010)]
            get;
            [param: In()]
            [DispId(0x60020010)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            set;
        }

        /// <summary>
        ///  IRDimLatBuckCbCoeffDiagramANS
        /// </summary>
        [DispId(0x60020012)]
        IRDimLatBuckCbCoeffDiagramANS LatBuckCbCoeffDiagram {
            // The Cb diagram has its own interface type, IRDimLatBuckCbCoeffDiagramANS, so a
            // flange coefficient diagram cannot be assigned here without a compile error.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(0x60020012)]
            get;
            [param: In()]
            [DispId(0x60020012)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            set;
        }

        /// <summary>
        ///  double
        /// </summary>
        [DispId(0x60020014)]
        double LatBuckCbCoeff {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(0x60020014)]
            get;
            [param: In()]
            [DispId(0x60020014)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            set;
        }

        /// <summary>
        ///  IRDimBuckDiagramANS
        /// </summary>
        [DispId(0x60020016)]
        IRDimBuckDiagramANS BucklingDiagramY_OfSegments {
            // The segment variant uses the same IRDimBuckDiagramANS type as BucklingDiagramY, so
            // an object read from either property type-checks for the other's setter.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(0x60020016)]
            get;
            [param: In()]
            [DispId(0x60020016)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            set;
        }

        /// <summary>
        ///  IRDimBuckDiagramANS
        /// </summary>
        [DispId(0x60020018)]
        IRDimBuckDiagramANS SegmentBucklingDiagramZ_OfSegments {
            // This member is read-only: the segment Z diagram is read through 0x60020018 and
            // written through the separate write-only property SegmentBucklingDiagramZ at
            // 0x60020019. Code that reads the diagram and then writes it must therefore use two
            // different property names.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(0x60020018)]
            get;
        }

        /// <summary>
        ///  IRDimBuckDiagramANS
        /// </summary>
        [DispId(0x60020019)]
        IRDimBuckDiagramANS SegmentBucklingDiagramZ {
            // This member is write-only, so C# code cannot read it. Reads go through
            // SegmentBucklingDiagramZ_OfSegments, and this setter keeps its own DispId, one past
            // that getter's.
            [param: In()]
            [DispId(0x60020019)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            set;
        }

        /// <summary>
        ///  IRDimLatBuckCoefDiagramANS
        /// </summary>
        [DispId(0x6002001A)]
        IRDimLatBuckCoefDiagramANS LatBuckCoef_UppFlan_OfSegments {
            // Together with the lower-flange property that follows, this gives per-segment flange
            // diagrams alongside the whole-member ones at 0x6002000A and 0x6002000C. Each pair has
            // distinct DispIds.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(0x6002001A)]
            get;
            [param: In()]
            [DispId(0x6002001A)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            set;
        }

        /// <summary>
        ///  IRDimLatBuckCoefDiagramANS
        /// </summary>
        [DispId(0x6002001C)]
        IRDimLatBuckCoefDiagramANS LatBuckCoef_LowFlan_OfSegments {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(0x6002001C)]
            get;
            [param: In()]
            [DispId(0x6002001C)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            set;
        }

        /// <summary>
        ///  void
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [DispId(0x6002001E)]
        void TransStiffClear();

        /// <summary>
        ///  int
        /// </summary>
        [DispId(0x6002001F)]
        int TransStiffCoordNum {
            // This int is get-only, so managed code cannot assign it. Any change to its value
            // comes from the COM object's side.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(0x6002001F)]
            get;
        }

        /// <summary>
        ///  int
        /// </summary>
        [DispId(0x60020020)]
        int TransStiffCoordsRelative {
            // The relative-coordinates setting is a plain int with both accessors. The declaration
            // does not restrict it to a flag's two values.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(0x60020020)]
            get;
            [param: In()]
            [DispId(0x60020020)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            set;
        }

        /// <summary>
        /// This DispId is written in decimal: 1610743842 equals 0x60020000 + 0x22 = 0x60020022,
        /// which continues the hex sequence after TransStiffCoordsRelative at 0x60020020. The
        /// MarshalAs attributes pin no to a 32-bit integer (I4) and coord to a 64-bit double (R8),
        /// and both are sent in only.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [DispId(1610743842)]
        void SetTransStiffCoordValue([In()] [MarshalAs(UnmanagedType.I4)] int no, [In()] [MarshalAs(UnmanagedType.R8)] double coord);

        /// <summary>
        /// 1610743843 equals 0x60020023. coord is an out parameter marked [Out] and R8, so the COM
        /// object writes the double into the caller's variable and the caller's previous value is
        /// not sent in.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [DispId(1610743843)]
        void GetTransStiffCoordValue([In()] [MarshalAs(UnmanagedType.I4)] int no, [Out()] [MarshalAs(UnmanagedType.R8)] out double coord);

        /// <summary>
        ///  int
        /// </summary>
        [DispId(0x60020024)]
        int SeismicAnalysis {
            // SeismicAnalysis is exchanged as an int, and any int value set passes through the
            // declaration unchanged.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(0x60020024)]
            get;
            [param: In()]
            [DispId(0x60020024)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            set;
        }

        /// <summary>
        ///  IRDimSeismicSystemANS
        /// </summary>
        [DispId(0x60020026)]
        IRDimSeismicSystemANS SeismicSystem {
            // Like the element type below, this passes a reference to another COM interface, so
            // reading and writing it moves interface references rather than plain values.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(0x60020026)]
            get;
            [param: In()]
            [DispId(0x60020026)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            set;
        }

        /// <summary>
        ///  IRDimSeismicElementTypeANS
        /// </summary>
        [DispId(0x60020028)]
        IRDimSeismicElementTypeANS SeismicElementType {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(0x60020028)]
            get;
            [param: In()]
            [DispId(0x60020028)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            set;
        }

        /// <summary>
        ///  double
        /// </summary>
        [DispId(0x6002002A)]
        double FactAnetto {
            // FactAnetto uses DispId 0x6002002A here but 0x60020016 in IRDimMembParamsAS41.
            // Sharing a name does not mean sharing a dispatch identifier, so late-bound code must
            // resolve members per interface.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(0x6002002A)]
            get;
            [param: In()]
            [DispId(0x6002002A)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            set;
        }

        /// <summary>
        ///  double
        /// </summary>
        [DispId(0x6002002C)]
        double ShearLagFactorU {
            // ShearLagFactorU is a double with both accessors at 0x6002002C. This interface has
            // it, but IRDimMembParamsAS41 does not.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(0x6002002C)]
            get;
            [param: In()]
            [DispId(0x6002002C)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            set;
        }

        /// <summary>
        ///  int
        /// </summary>
        [DispId(0x6002002E)]
        int TubeControl {
            // TubeControl is 0x6002002E here and 0x60020018 in IRDimMembParamsAS41, where this
            // interface uses 0x60020018 for SegmentBucklingDiagramZ_OfSegments.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(0x6002002E)]
            get;
            [param: In()]
            [DispId(0x6002002E)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            set;
        }

        /// <summary>
        ///  int
        /// </summary>
        [DispId(0x60020030)]
        int TorsBuckOn {
            // Like IShapedMembOn and MajorAxisOn below, this switch is an int rather than a bool,
            // so any int value set is passed through.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(0x60020030)]
            get;
            [param: In()]
            [DispId(0x60020030)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            set;
        }

        /// <summary>
        ///  int
        /// </summary>
        [DispId(0x60020032)]
        int IShapedMembOn {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(0x60020032)]
            get;
            [param: In()]
            [DispId(0x60020032)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            set;
        }

        /// <summary>
        ///  int
        /// </summary>
        [DispId(0x60020034)]
        int MajorAxisOn {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(0x60020034)]
            get;
            [param: In()]
            [DispId(0x60020034)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            set;
        }

        /// <summary>
        ///  double
        /// </summary>
        [DispId(0x60020036)]
        double XYa {
            // XYa is the last member. New members appended after it keep existing vtable slots and
            // DispIds intact, whereas inserting members earlier would shift every later slot.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(0x60020036)]
            get;
            [param: In()]
            [DispId(0x60020036)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            set;
        }
        #endregion
    }
}
