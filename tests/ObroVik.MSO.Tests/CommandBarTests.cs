using System;
using System.Reflection;
using ObroVik.MSO;
using Xunit;

namespace ObroVik.MSO.Tests
{
	/// <summary>
	/// Rules of the command bar components and the infrastructure they rest on.
	/// </summary>
	public class CommandBarTests
	{
		[Fact]
		public void ControlsKeepTheirOrderAndFindTheirBar()
		{
			OBDELIXCommandBar bar = new OBDELIXCommandBar();
			OBDELIXCommandBarPopup popup = new OBDELIXCommandBarPopup();
			OBDELIXCommandBarButton first = new OBDELIXCommandBarButton();
			OBDELIXCommandBarButton inner = new OBDELIXCommandBarButton();
			OBDELIXCommandBarButton last = new OBDELIXCommandBarButton();
			bar.Controls.Add(popup);
			bar.Controls.Add(last);
			bar.Controls.Insert(0, first);
			popup.Controls.Add(inner);

			Assert.Same(first, bar.Controls[0]);
			Assert.Same(popup, bar.Controls[1]);
			Assert.Same(last, bar.Controls[2]);
			// A control in a popup belongs to the popup's bar.
			Assert.Same(bar, inner.GetCommandBar());
			// A disposed control leaves its bar.
			popup.Dispose();
			Assert.Equal(2, bar.Controls.Count);
			Assert.Same(last, bar.Controls[1]);
		}

		[Fact]
		public void MsoEnumsHoldOfficesValuesUnderBothSpellings()
		{
			// CommandBars.Add, a button's Style and State take these as Office's own values.
			Assert.Equal(1, (int)OBDELIXMsoBarPosition.msoBarTop);
			Assert.Equal(4, (int)OBDELIXMsoBarPosition.obdelixMsoBarFloating);
			Assert.Equal(OBDELIXMsoBarPosition.msoBarFloating, OBDELIXMsoBarPosition.obdelixMsoBarFloating);
			Assert.Equal(2, (int)OBDELIXMsoButtonStyle.obdelixMsoButtonCaption);
			Assert.Equal(3, (int)OBDELIXMsoButtonStyle.msoButtonIconAndCaption);
			Assert.Equal(-1, (int)OBDELIXMsoButtonState.msoButtonDown);
			Assert.Equal(OBDELIXMsoButtonState.msoButtonUp, OBDELIXMsoButtonState.obdelixMsoButtonUp);
			Assert.Equal(2, (int)OBDELIXMsoBarType.obdelixMsoBarTypePopup);
		}

		[Fact]
		public void ReleaseComObjectLeavesPlainObjectsAlone()
		{
			// Marshal.ReleaseComObject throws for these; the host's objects here are all plain.
			Assert.Equal(0, Globals.ReleaseComObject(new object()));
			Assert.Equal(0, Globals.ReleaseComObject(null));
		}

		[Fact]
		public void HostTablesFollowTheEnumsOrder()
		{
			foreach (FieldInfo field in typeof(OBDELIXOfficeHostApp).GetFields(BindingFlags.Public | BindingFlags.Static))
			{
				OBDELIXOfficeHostApp host = (OBDELIXOfficeHostApp)field.GetValue(null);
				if (host == OBDELIXOfficeHostApp.ohaUnknown) continue;
				string name = field.Name.Substring(3);
				int i = Globals.IndexOfApp(host);
				Assert.Equal("Microsoft " + name, Consts.obdelixOfficeAppNames[i]);
				Assert.Contains(name, Consts.obdelixOfficeAppKeys[i]);
				Assert.StartsWith(name == "Project" ? "MSProject" : name, Consts.obdelixOfficeProgIDs[i]);
			}
			Assert.Equal(11, Consts.obdelixOfficeAppKeys.Length);
		}
	}
}
