namespace ObroVik.MSO
{
    /// <summary>
    /// The result of an Excel XML import, as Excel passes it to WorkbookAfterXmlImport. The host's own numbers pass through unchanged; the framework names none of them.
    /// </summary>
    public enum ADXxlXmlImportResult
    {
    }
}
