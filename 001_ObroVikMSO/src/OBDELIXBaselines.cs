namespace ObroVik.MSO
{
    /// <summary>
    /// A Project baseline, as Project passes it to the baseline events. The host's own numbers pass through unchanged; the framework names none of them.
    /// </summary>
    public enum OBDELIXBaselines
    {
    }
}
