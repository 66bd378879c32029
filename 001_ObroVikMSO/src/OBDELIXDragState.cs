namespace ObroVik.MSO
{
    /// <summary>
    /// Where a drag is, as MSForms controls pass it to BeforeDragOver. The host's own numbers pass through unchanged; the framework names none of them.
    /// </summary>
    public enum OBDELIXDragState
    {
    }
}
