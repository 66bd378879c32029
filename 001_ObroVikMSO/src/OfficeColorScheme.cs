namespace ObroVik.MSO
{
    /// <summary>
    /// The Office 2007 color scheme; the values are those of the Theme registry value under Office\12.0\Common.
    /// </summary>
    public enum OfficeColorScheme
    {
        Unknown = 0,
        Blue = 1,
        Silver = 2,
        Black = 3
    }
}
