namespace ObroVik.MSO
{
    /// <summary>
    /// What Project copies into an interim plan, as it passes it to ProjectBeforeSaveBaseline. The host's own numbers pass through unchanged; the framework names none of them.
    /// </summary>
    public enum OBDELIXSaveBaselineFrom
    {
    }
}
