namespace ObroVik.MSO
{
    /// <summary>
    /// The mode a form region is shown in (read, compose, preview). The host's own numbers pass through unchanged; the framework names none of them.
    /// </summary>
    public enum OBDELIXOlFormRegionMode
    {
    }
}
