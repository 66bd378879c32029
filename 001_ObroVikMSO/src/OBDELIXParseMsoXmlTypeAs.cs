using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// How a button that refers to a built-in control (IdMso) is written: as a button, or as a generic control element.
    /// </summary>
    [ComVisible(false)]
    public enum OBDELIXParseMsoXmlTypeAs
    {
        pxtDefault,
        pxtControl
    }
}
