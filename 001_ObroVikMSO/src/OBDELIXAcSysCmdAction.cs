namespace ObroVik.MSO
{
    /// <summary>
    /// The Access SysCmd actions the framework calls.
    /// </summary>
    public enum OBDELIXAcSysCmdAction
    {
        acSysCmdGetObjectState = 10
    }
}
