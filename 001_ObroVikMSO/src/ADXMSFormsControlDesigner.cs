/*
 * Checks, when the designer is attached to a component, that the root component in the designer
 * host is an OBDELIXDocumentModule. It refuses placement anywhere else and keeps that root so
 * other code can read it through Module.
 */
using System;
using System.Windows.Forms;
using System.ComponentModel.Design;
using System.ComponentModel;

namespace ObroVik.MSO
{
    /// <summary>
    /// Designer for components that must sit on an OBDELIXDocumentModule; it keeps the module so the
    /// component can reach it.
    /// </summary>
    internal class ADXMSFormsControlDesigner : ComponentDesigner
    {
        private OBDELIXDocumentModule tModule = null;

        public ADXMSFormsControlDesigner() : base()
        {
        }

        public OBDELIXDocumentModule Module
        {
            get
            {
                return tModule;
            }
        }

        public override void Initialize(IComponent component)
        {
            base.Initialize(component);

            IDesignerHost container = GetService(typeof(IDesignerHost)) as IDesignerHost;

            // Module is set only after this check passes, so it stays null for a designer whose
            // Initialize threw.
            if (!(container.RootComponent is OBDELIXDocumentModule))
            {
                throw new Exception("It isn't possible to place the component here!");
            }

            tModule = container.RootComponent as OBDELIXDocumentModule;
        }

        protected override void Dispose(bool disposing)
        {
            base.Dispose (disposing);
        }
    }
}
