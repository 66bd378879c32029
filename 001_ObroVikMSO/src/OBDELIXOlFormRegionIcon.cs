namespace ObroVik.MSO
{
    /// <summary>
    /// Which form region icon Outlook asks for. The host's own numbers pass through unchanged; the framework names none of them.
    /// </summary>
    public enum OBDELIXOlFormRegionIcon
    {
    }
}
