namespace ObroVik.MSO
{
    /// <summary>
    /// Whether a form region is separate or adjoining. The host's own numbers pass through unchanged; the framework names none of them.
    /// </summary>
    public enum OBDELIXOlFormRegionSize
    {
    }
}
