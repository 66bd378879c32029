namespace ObroVik.MSO
{
    /// <summary>
    /// The result of an Excel XML export, as Excel passes it to WorkbookAfterXmlExport. The host's own numbers pass through unchanged; the framework names none of them.
    /// </summary>
    public enum ADXxlXmlExportResult
    {
    }
}
