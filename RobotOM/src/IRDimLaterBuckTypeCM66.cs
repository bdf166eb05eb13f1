namespace RobotOM
{
    /// <summary>
    /// Type of the property LatBuckType of IRDimMembParamsCM66. Its setters carry no
    /// MarshalAs(UnmanagedType.Interface), so it is an enum that crosses COM as a 32-bit integer.
    /// These files name none of its values, so it declares no members: a value is the host's
    /// integer, cast to this type.
    /// </summary>
    public enum IRDimLaterBuckTypeCM66
    {
    }
}
