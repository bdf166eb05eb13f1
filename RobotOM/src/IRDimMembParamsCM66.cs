namespace RobotOM
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// Interface IRDimMembParamsCM66
    /// </summary>
    [ComImport]
    [Guid("34C1F17A-9D20-4775-B57A-B154A033C1FA")]
    [TypeLibType((short)0x1040)]
    public interface IRDimMembParamsCM66
    {
        /// <summary>
        /// Property BucklingDiagramY
        /// </summary>
        [DispId(0x60020000)]
        IRDimBuckDiagramCM66 BucklingDiagramY { [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x60020000)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x60020000)] [param: In] set; }

        /// <summary>
        /// Property BucklingDiagramZ
        /// </summary>
        [DispId(0x60020002)]
        IRDimBuckDiagramCM66 BucklingDiagramZ { [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x60020002)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x60020002)] [param: In] set; }

        /// <summary>
        /// Property BuckLenghtCoeffY
        /// </summary>
        [DispId(0x60020004)]
        double BuckLenghtCoeffY { [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x60020004)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x60020004)] [param: In] set; }

        /// <summary>
        /// Property BuckLenghtCoeffZ
        /// </summary>
        [DispId(0x60020006)]
        double BuckLenghtCoeffZ { [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x60020006)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x60020006)] [param: In] set; }

        /// <summary>
        /// Property LoadTypeMomMcY
        /// </summary>
        [DispId(0x60020008)]
        double LoadTypeMomMcY { [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x60020008)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x60020008)] [param: In] set; }

        /// <summary>
        /// Property LoadTypeMomMcZ
        /// </summary>
        [DispId(0x6002000A)]
        double LoadTypeMomMcZ { [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x6002000A)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x6002000A)] [param: In] set; }

        /// <summary>
        /// Property LoadTypeDistY
        /// </summary>
        [DispId(0x6002000C)]
        double LoadTypeDistY { [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x6002000C)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x6002000C)] [param: In] set; }

        /// <summary>
        /// Property LoadTypeDistZ
        /// </summary>
        [DispId(0x6002000E)]
        double LoadTypeDistZ { [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x6002000E)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x6002000E)] [param: In] set; }

        /// <summary>
        /// Property LatBuckType
        /// </summary>
        [DispId(0x60020010)]
        IRDimLaterBuckTypeCM66 LatBuckType { [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x60020010)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x60020010)] [param: In] set; }

        /// <summary>
        /// Property LoadLevel
        /// </summary>
        [DispId(0x60020012)]
        IRDimLoadLevelCM66 LoadLevel { [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x60020012)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x60020012)] [param: In] set; }

        /// <summary>
        /// Property LoadLevelValue
        /// </summary>
        [DispId(0x60020014)]
        double LoadLevelValue { [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x60020014)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x60020014)] [param: In] set; }

        /// <summary>
        /// Property LatBuckCoef_LowFlan
        /// </summary>
        [DispId(0x60020016)]
        IRDimLatBuckCoefDiagramCM66 LatBuckCoef_LowFlan { [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x60020016)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x60020016)] [param: In] set; }

        /// <summary>
        /// Property LatBuckCoef_UppFlan
        /// </summary>
        [DispId(0x60020018)]
        IRDimLatBuckCoefDiagramCM66 LatBuckCoef_UppFlan { [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x60020018)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x60020018)] [param: In] set; }

        /// <summary>
        /// Property UserDefLatBuckCoef_LowFlan
        /// </summary>
        [DispId(0x6002001A)]
        double UserDefLatBuckCoef_LowFlan { [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x6002001A)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x6002001A)] [param: In] set; }

        /// <summary>
        /// Property UserDefLatBuckCoef_UppFlan
        /// </summary>
        [DispId(0x6002001C)]
        double UserDefLatBuckCoef_UppFlan { [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x6002001C)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x6002001C)] [param: In] set; }

        /// <summary>
        /// Property LoadTypeY
        /// </summary>
        [DispId(0x6002001E)]
        IRDimLoadTypeCM66 LoadTypeY { [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x6002001E)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x6002001E)] [param: In] set; }

        /// <summary>
        /// Property LoadTypeZ
        /// </summary>
        [DispId(0x60020020)]
        IRDimLoadTypeCM66 LoadTypeZ { [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x60020020)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x60020020)] [param: In] set; }

        /// <summary>
        /// Property TensAreaNetGros
        /// </summary>
        [DispId(0x60020022)]
        double TensAreaNetGros { [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x60020022)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x60020022)] [param: In] set; }

        /// <summary>
        /// Property TubeControl
        /// </summary>
        [DispId(0x60020024)]
        int TubeControl { [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x60020024)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x60020024)] [param: In] set; }

        /// <summary>
        /// Property AmplificationCoeff
        /// </summary>
        [DispId(0x60020026)]
        IRDimAmplificationCM66 AmplificationCoeff { [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x60020026)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x60020026)] [param: In] set; }

    }
 }
