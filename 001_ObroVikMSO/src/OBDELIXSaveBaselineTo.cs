namespace ObroVik.MSO
{
    /// <summary>
    /// Where Project saves or clears an interim plan, as it passes it to the baseline events. The host's own numbers pass through unchanged; the framework names none of them.
    /// </summary>
    public enum OBDELIXSaveBaselineTo
    {
    }
}
