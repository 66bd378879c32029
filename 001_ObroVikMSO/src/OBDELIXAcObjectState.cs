namespace ObroVik.MSO
{
    /// <summary>
    /// The state of the object active in Access, as SysCmd(acSysCmdGetObjectState) returns it; 0 when no object is open.
    /// </summary>
    public enum OBDELIXAcObjectState
    {
        acObjStateDefault = 0
    }
}
