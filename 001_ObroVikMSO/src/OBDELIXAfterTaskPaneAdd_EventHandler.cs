using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles the <see cref="OBDELIXAddinModule.OnAfterTaskPaneAdd">OBDELIXAddinModule.OnAfterTaskPaneAdd</see> event.
    /// </summary>

    [ComVisible(false)]
    public delegate void OBDELIXAfterTaskPaneAdd_EventHandler(object sender, object userControl);

}
