using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles the <see cref="OBDELIXAddinModule.OnBeforeTaskPaneAdd">OBDELIXAddinModule.OnBeforeTaskPaneAdd</see> event.
    /// </summary>

    [ComVisible(false)]
    public delegate void OBDELIXBeforeTaskPaneAdd_EventHandler(object sender, OBDELIXTaskPaneAddEventArgs e);

}
