using System;
using System.Collections;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace ObroVik.MSO
{
	/// <summary>
	/// Lists the ProgIDs of the classes of the project (those with a ProgId attribute), found
	/// through the designer's type discovery service.
	/// </summary>
	internal class OBDELIXProgIdEditor : OBDELIXListEditor
	{
		protected override void Fill(ITypeDescriptorContext context, IServiceProvider provider, ListBox listBox)
		{
			ITypeDiscoveryService discovery = provider.GetService(typeof(ITypeDiscoveryService)) as ITypeDiscoveryService;
			if (discovery == null)
				return;
			ArrayList progIds = new ArrayList();
			foreach (Type type in discovery.GetTypes(typeof(object), true))
			{
				if (!type.IsClass || type.IsAbstract)
					continue;
				object[] attrs = type.GetCustomAttributes(typeof(ProgIdAttribute), false);
				if (attrs.Length > 0 && !progIds.Contains(((ProgIdAttribute)attrs[0]).Value))
					progIds.Add(((ProgIdAttribute)attrs[0]).Value);
			}
			progIds.Sort();
			listBox.Items.AddRange(progIds.ToArray());
		}
	}
}
