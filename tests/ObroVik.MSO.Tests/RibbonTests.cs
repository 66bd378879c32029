using System;
using System.ComponentModel;
using ObroVik.MSO;
using Xunit;

namespace ObroVik.MSO.Tests
{
	/// <summary>
	/// The rules the ribbon markup and callbacks rest on: a control collection keeps its order and
	/// each member's way back to its owner, it takes only what the owner allows, the ribbon flags
	/// agree with their text form, and a repurposed command's cancel reaches the host.
	/// </summary>
	public class RibbonTests
	{
		[Fact]
		public void ControlCollectionKeepsOrderAndOwner()
		{
			OBDELIXRibbonTab tab = new OBDELIXRibbonTab();
			OBDELIXRibbonGroup first = new OBDELIXRibbonGroup();
			OBDELIXRibbonGroup second = new OBDELIXRibbonGroup();
			OBDELIXRibbonGroup third = new OBDELIXRibbonGroup();
			tab.Controls.Add(first);
			tab.Controls.Add(third);
			tab.Controls.Insert(1, second);

			Assert.Equal(3, tab.Controls.Count);
			Assert.Same(first, tab.Controls[0]);
			Assert.Same(second, tab.Controls[1]);
			Assert.Same(third, tab.Controls[2]);
			Assert.Same(tab, second.Collection.Owner);

			// A disposed control leaves its collection; a removed one loses its way back.
			second.Dispose();
			Assert.Equal(2, tab.Controls.Count);
			Assert.Same(third, tab.Controls[1]);
			tab.Controls.Remove(first);
			Assert.Null(first.Collection);
			Assert.Same(third, tab.Controls[0]);
		}

		[Fact]
		public void ControlCollectionTakesOnlyWhatTheOwnerAllows()
		{
			OBDELIXRibbonTab tab = new OBDELIXRibbonTab();
			Assert.Throws<ArgumentException>(() => tab.Controls.Add(new OBDELIXRibbonButton()));
			Assert.Empty(tab.Controls);

			// A split button holds one menu, and nothing else.
			OBDELIXRibbonSplitButton split = new OBDELIXRibbonSplitButton();
			split.Controls.Add(new OBDELIXRibbonMenu());
			Assert.Throws<ArgumentException>(() => split.Controls.Add(new OBDELIXRibbonMenu()));
			Assert.Single(split.Controls);
		}

		[Fact]
		public void RibbonFlagsAgreeWithTheirTextAndRibbonIds()
		{
			OBDELIXRibbonTab tab = new OBDELIXRibbonTab();
			PropertyDescriptor ribbons = TypeDescriptor.GetProperties(tab)["Ribbons"];
			TypeConverter converter = ribbons.Converter;

			object value = converter.ConvertFrom(null, null, "OutlookMailCompose; ExcelWorkbook;PowerPointPresentation");
			Assert.Equal(OBDELIXRibbons.msrOutlookMailCompose | OBDELIXRibbons.msrExcelWorkbook | OBDELIXRibbons.msrPowerPointPresentation, value);

			ribbons.SetValue(tab, OBDELIXRibbons.msrOutlookSharingCompose | OBDELIXRibbons.msrWordDocument);
			Assert.Equal("OutlookSharingCompose;WordDocument", converter.ConvertTo(new Context(tab, ribbons), null, null, typeof(string)));

			// The ribbon-ID names the module matches on are the same bits.
			Assert.Equal(OBDELIXRibbons.msrOutlookMailRead, OBDELIXRibbons.Mail_Read);
			Assert.Equal(OBDELIXRibbons.msrOutlookResponseCounterPropose, OBDELIXRibbons.Response_CounterPropose);
			Assert.Equal(OBDELIXRibbons.msrAccessDatabase, OBDELIXRibbons.Access_Database);
			Assert.Equal((OBDELIXRibbons)0, OBDELIXRibbons.msrOutlook & (OBDELIXRibbons.msrExcel | OBDELIXRibbons.msrWord | OBDELIXRibbons.msrAccess | OBDELIXRibbons.msrPowerPoint));
			Assert.Equal(OBDELIXRibbons.msrOutlookSharingCompose, OBDELIXRibbons.msrOutlook & OBDELIXRibbons.msrOutlookSharingCompose);
		}

		[Fact]
		public void RepurposedCommandCancelReachesTheHost()
		{
			OBDELIXRibbonCommand command = new OBDELIXRibbonCommand();
			bool pressedSeen = false;
			command.OnAction += delegate(object sender, IRibbonControl control, bool pressed, OBDELIXCancelEventArgs e)
			{
				pressedSeen = pressed;
				e.Cancel = true;
			};
			OBDELIXRibbonOnActionEventArgs args = new OBDELIXRibbonOnActionEventArgs(null, true, false);
			((IADXRibbonComponent)command).DoAction(args);
			Assert.True(pressedSeen);
			Assert.True(args.CancelDefault);
		}
	}
}
