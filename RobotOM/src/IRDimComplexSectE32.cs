/*
 * Declares a COM interop contract through which managed code reads and writes the settings of one
 * complex-section object held by a COM server. The interface has no managed implementation. Each
 * property get or set becomes a call into the COM object, which stores the values and does any
 * validation. Most settings come as XY/XZ pairs of the same type, so a caller changing one of a
 * pair sets its twin through a separate property. The last four properties have no pair. The shown
 * code imposes no order on the calls.
 */
namespace RobotOM
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// The Guid must match the interface identifier the COM server exposes. If it is changed,
    /// casting the server's objects to this interface fails at run time.
    /// </summary>
    [Guid("BE819121-D324-4816-AC3A-44F295AFF298")]
    [ComImport]
    [TypeLibType(4160)]
    public interface IRDimComplexSectE32
    {
        /// <summary>
        /// The getter and setter of each property share one DispId, so late-bound callers reach
        /// both through the same id. These ids have to stay as the server defines them. Active is
        /// exchanged as a plain int rather than a bool, so the COM object, not this code, decides
        /// which values mean what.
        /// </summary>
        [DispId(1610743808)]
        int Active { [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743808)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743808)] [param: In] set; }

        /// <summary>
        /// Ints and doubles cross the boundary as plain values. There is no range or sign check on
        /// the managed side, so any rejection comes from the COM object and surfaces as an
        /// exception raised from its failing HRESULT.
        /// </summary>
        [DispId(1610743810)]
        int NoLaticeXY { [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743810)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743810)] [param: In] set; }

        [DispId(1610743812)]
        int NoLaticeXZ { [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743812)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743812)] [param: In] set; }

        /// <summary>
        /// The value's allowed set is whatever IRDimComplexSectChordConnTypeE32 defines. The
        /// interface itself passes it through without checking.
        /// </summary>
        [DispId(1610743814)]
        IRDimComplexSectChordConnTypeE32 ChordConnectTypeXY { [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743814)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743814)] [param: In] set; }

        [DispId(1610743816)]
        IRDimComplexSectChordConnTypeE32 ChordConnectTypeXZ { [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743816)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743816)] [param: In] set; }

        /// <summary>
        /// The paired double properties work the same way: the XY and XZ members are separate calls
        /// with separate DispIds.
        /// </summary>
        [DispId(1610743818)]
        double BattenHeightXY { [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743818)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743818)] [param: In] set; }

        [DispId(1610743820)]
        double BattenHeightXZ { [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743820)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743820)] [param: In] set; }

        [DispId(1610743822)]
        double BattenThicknessXY { [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743822)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743822)] [param: In] set; }

        [DispId(1610743824)]
        double BattenThicknessXZ { [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743824)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743824)] [param: In] set; }

        /// <summary>
        /// String properties are marshalled as BSTR. On set, the marshaler copies the .NET string
        /// into a BSTR for the duration of the call. On get, it converts the returned BSTR into a
        /// new .NET string and frees the BSTR, so callers never handle COM memory.
        /// </summary>
        [DispId(1610743826)]
        string LaticeDiagonal_BaseXY { [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743826)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743826)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        [DispId(1610743828)]
        string LaticeDiagonal_BaseXZ { [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743828)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743828)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        [DispId(1610743830)]
        string LaticeDiagonal_SectXY { [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743830)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743830)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        [DispId(1610743832)]
        string LaticeDiagonal_SectXZ { [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743832)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743832)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        /// <summary>
        /// Numeric partners of the string-valued LaticeDiagonal properties are exchanged as
        /// doubles.
        /// </summary>
        [DispId(1610743834)]
        double LaticeDiagonal_Ad_XY { [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743834)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743834)] [param: In] set; }

        [DispId(1610743836)]
        double LaticeDiagonal_Ad_XZ { [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743836)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743836)] [param: In] set; }

        [DispId(1610743838)]
        string LaticePost_BaseXY { [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743838)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743838)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        [DispId(1610743840)]
        string LaticePost_BaseXZ { [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743840)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743840)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        [DispId(1610743842)]
        string LaticePost_SectXY { [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743842)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743842)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        [DispId(1610743844)]
        string LaticePost_SectXZ { [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743844)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743844)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        [DispId(1610743846)]
        double LaticePost_Av_XY { [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743846)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743846)] [param: In] set; }

        [DispId(1610743848)]
        double LaticePost_Av_XZ { [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743848)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743848)] [param: In] set; }

        /// <summary>
        /// Distribution, BattensOrLaticeFieldsNum, Spacing_a and LaticeType are single values with
        /// no XY/XZ split.
        /// </summary>
        [DispId(1610743850)]
        IRDimComplexSectDistTypeE32 Distribution { [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743850)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743850)] [param: In] set; }

        [DispId(1610743852)]
        int BattensOrLaticeFieldsNum { [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743852)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743852)] [param: In] set; }

        [DispId(1610743854)]
        double Spacing_a { [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743854)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743854)] [param: In] set; }

        /// <summary>
        /// LaticeType is typed as IRDimComplexSectLaticeTypeE32, and the same pass-through applies
        /// as for the other typed properties.
        /// </summary>
        [DispId(1610743856)]
        IRDimComplexSectLaticeTypeE32 LaticeType { [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743856)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743856)] [param: In] set; }
    }
}
