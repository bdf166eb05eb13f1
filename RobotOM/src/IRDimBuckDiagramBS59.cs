namespace RobotOM
{
    using System.Runtime.InteropServices;

    /// <summary>
    /// Type of the properties BucklingDiagramY, BucklingDiagramZ of IRDimMembParamsBS59. Its
    /// setters pass it marshalled as UnmanagedType.Interface, so it is a COM interface. These files
    /// name none of its members and not its GUID, so it is declared empty and without ComImport:
    /// the host hands such objects out and callers only pass them back.
    /// </summary>
    [TypeLibType((short) 0x1040)]
    public interface IRDimBuckDiagramBS59
    {
    }
}
