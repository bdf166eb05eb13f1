/*
 * Declares a COM-imported interface with a smaller set of member design parameters than
 * IRDimMembParamsANS, covering buckling diagrams and length coefficients, lateral buckling
 * coefficients, FactAnetto and TubeControl. Every accessor is InternalCall, so the runtime
 * forwards each get and set to the COM object identified by the Guid and no managed code runs. Its
 * first eleven properties use the same names and DispIds as the ANS interface, but the
 * object-typed ones are typed with the AS41 diagram interfaces instead.
 */
namespace RobotOM {
    using System;
    using System.Runtime.InteropServices;


/// <summary>
///  The IRDimMembParamsAS41 interface. 
///  This interface is part of the RobotOM class library. 
///  </summary>
    [ComImport()]
    [Guid("BDD956EE-777D-4B27-9910-D67AEDEFB72A")]
    [TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual)]
    public interface IRDimMembParamsAS41 {
        #region IRDimMembParamsAS41 Members

        /// <summary>
        ///  IRDimBuckDiagramAS41
        /// </summary>
        [DispId(0x60020000)]
        IRDimBuckDiagramAS41 BucklingDiagramY {
            // The Guid differs from the ANS interface, but this DispId is the same 0x60020000, and
            // the getter and setter share it.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(0x60020000)]
            get;
            // [param: In()] sends the assigned diagram reference into the COM object only.
            [param: In()]
            [DispId(0x60020000)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            set;
        }

        /// <summary>
        ///  IRDimBuckDiagramAS41
        /// </summary>
        [DispId(0x60020002)]
        IRDimBuckDiagramAS41 BucklingDiagramZ {
            // Member order sets the vtable slots of this dual interface, so reordering properties
            // or removing an accessor would redirect early-bound calls to other members.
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
            // The double is passed by value with no limit in the declaration, so any value set
            // reaches the COM object.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(0x60020004)]
            get;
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
            // LatBuck is an int switch, not a bool, so the declaration does not restrict it to 0
            // and 1.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(0x60020008)]
            get;
            [param: In()]
            [DispId(0x60020008)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            set;
        }

        /// <summary>
        ///  IRDimLatBuckCoefDiagramAS41
        /// </summary>
        [DispId(0x6002000A)]
        IRDimLatBuckCoefDiagramAS41 LatBuckCoef_UppFlan {
            // This diagram is typed IRDimLatBuckCoefDiagramAS41, which is a different declared
            // type from the ANS flange diagram property.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(0x6002000A)]
            get;
            [param: In()]
            [DispId(0x6002000A)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            set;
        }

        /// <summary>
        ///  IRDimLatBuckCoefDiagramAS41
        /// </summary>
        [DispId(0x6002000C)]
        IRDimLatBuckCoefDiagramAS41 LatBuckCoef_LowFlan {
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
            // This user-defined coefficient is a scalar double with its own DispId, separate from
            // the flange diagram at 0x6002000A.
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
        ///  IRDimLatBuckCbCoeffDiagramAS41
        /// </summary>
        [DispId(0x60020012)]
        IRDimLatBuckCbCoeffDiagramAS41 LatBuckCbCoeffDiagram {
            // The Cb diagram uses IRDimLatBuckCbCoeffDiagramAS41, a type separate from the flange
            // coefficient diagrams above.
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
        ///  double
        /// </summary>
        [DispId(0x60020016)]
        double FactAnetto {
            // FactAnetto uses 0x60020016 here, while the ANS interface uses 0x60020016 for
            // BucklingDiagramY_OfSegments. A DispId cached from one interface would therefore
            // address a different member on the other.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(0x60020016)]
            get;
            [param: In()]
            [DispId(0x60020016)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            set;
        }

        /// <summary>
        ///  int
        /// </summary>
        [DispId(0x60020018)]
        int TubeControl {
            // TubeControl is the last member, at 0x60020018, whereas the ANS interface uses
            // 0x6002002E for it. New members belong after it so that existing slots and DispIds
            // stay unchanged.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [DispId(0x60020018)]
            get;
            [param: In()]
            [DispId(0x60020018)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            set;
        }
        #endregion
    }
}
