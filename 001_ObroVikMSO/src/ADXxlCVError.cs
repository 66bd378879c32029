namespace ObroVik.MSO
{
    /// <summary>
    /// Excel's cell error values, as OBDELIXExcelAddinModule.CVErr takes them.
    /// </summary>
    public enum ADXxlCVError
    {
        xlErrDiv0 = 2007,
        xlErrNA = 2042,
        xlErrName = 2029,
        xlErrNull = 2000,
        xlErrNum = 2036,
        xlErrRef = 2023,
        xlErrValue = 2015
    }
}
