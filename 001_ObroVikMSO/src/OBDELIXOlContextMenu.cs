namespace ObroVik.MSO
{
    /// <summary>
    /// Which Outlook context menu closed, as Outlook passes it to ContextMenuClose. The host's own numbers pass through unchanged; the framework names none of them.
    /// </summary>
    public enum OBDELIXOlContextMenu
    {
    }
}
