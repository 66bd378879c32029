namespace ObroVik.MSO
{
    /// <summary>
    /// The stage of a document's sync with a server, as Word and Excel pass it to DocumentSync and WorkbookSync. The host's own numbers pass through unchanged; the framework names none of them.
    /// </summary>
    public enum OBDELIXSyncEventType
    {
    }
}
