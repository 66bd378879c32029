namespace ObroVik.MSO
{
    /// <summary>
    /// The type of the object active in Access, as CurrentObjectType returns it; -1 when none.
    /// </summary>
    public enum OBDELIXAcObjectType
    {
        obdelixAcDefault = -1
    }
}
