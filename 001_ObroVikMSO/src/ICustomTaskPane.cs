using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// What the module sees of a task pane component (OBDELIXTaskPane.AsCTP): the module it
    /// belongs to, the keys of its per-window instances, and the flag that holds back visibility
    /// updates while the module changes the panes itself.
    /// </summary>
    [ComVisible(false)]
    public interface ICustomTaskPane
    {
        OBDELIXAddinModule AddinModule { get; set; }
        long[] InstancesList { get; }
        bool LockUpdates { get; set; }
    }
}
