namespace ObroVik.MSO
{
    /// <summary>
    /// A Project assignment field, as Project passes it to the before-change events. The host's own numbers pass through unchanged; the framework names none of them.
    /// </summary>
    public enum OBDELIXAssignmentField
    {
    }
}
