/*
 * Runs the framework's component designers on a System.Design DesignSurface and checks what they
 * do as components are created, linked, edited and destroyed. Load starts a surface for a root
 * type and returns its IDesignerHost. Each CreateComponent on that host then sites the new
 * component and gives it its designer, so whatever the designers do on creation or change shows in
 * the asserts. Set changes a property through its PropertyDescriptor instead of the CLR setter,
 * and the update counters in the asserts move only through those changes. Context passes each
 * converter and editor the instance and property it works on.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing;
using System.Drawing.Design;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using ObroVik.MSO;
using Xunit;

namespace ObroVik.MSO.Tests
{
	/// <summary>
	/// The framework's design time on a DesignSurface (System.Design, the designer host Visual
	/// Studio runs it in). The module designers stop at their licence check; the control, command
	/// bar and ribbon designers check only the type of the root component, so they run on a module
	/// loaded with a plain root designer (DesignModule).
	/// </summary>
	public class DesignTimeTests
	{
		[Fact]
		public void ModuleDesignersStopAtTheLicenceCheck()
		{
			// roots and designers are parallel arrays: the designer at index i is the one whose
			// constructor the load of root type i must fail in.
			Type[] roots = { typeof(OBDELIXAddinModule), typeof(OBDELIXAddinAdditionalModule) };
			Type[] designers = { typeof(AddinModuleDesigner), typeof(AddinContainerDesigner) };
			for (int i = 0; i < roots.Length; i++)
			{
				DesignSurface surface = new DesignSurface();
				// Record.Exception turns the throw into a value, so the test can check where it
				// came from instead of failing on it.
				Exception e = Record.Exception(() => surface.BeginLoad(roots[i]));
				// No DTTools class: the designer's constructor throws, so no designer is made.
				Assert.NotNull(e);
				// Reflection names a constructor "..ctor", so the type's full name followed by
				// "..ctor" in the innermost stack trace pins the failure to that designer's
				// constructor and not to a later step.
				Assert.Contains(designers[i].FullName + "..ctor", e.GetBaseException().StackTrace);
				Assert.False(surface.IsLoaded);
			}
		}

		[Fact]
		public void ControlDesignersKeepTagsAndUpdateCountersInStep()
		{
			// DesignModule's plain root designer lets the load finish, so components can be
			// created on its host.
			IDesignerHost host = Load(typeof(DesignModule));
			OBDELIXCommandBar bar = (OBDELIXCommandBar)host.CreateComponent(typeof(OBDELIXCommandBar));
			OBDELIXCommandBar otherBar = (OBDELIXCommandBar)host.CreateComponent(typeof(OBDELIXCommandBar));
			OBDELIXCommandBarPopup popup = (OBDELIXCommandBarPopup)host.CreateComponent(typeof(OBDELIXCommandBarPopup));
			OBDELIXCommandBarButton button = (OBDELIXCommandBarButton)host.CreateComponent(typeof(OBDELIXCommandBarButton));
			bar.Controls.Add(popup);
			popup.Controls.Add(button);
			// Two built-in entries share Id 5 but sit on different bars; only the one on the bar
			// that holds the button should follow the button's tag.
			OBDELIXBuiltInControl onBar = BuiltIn(host, bar, 5);
			OBDELIXBuiltInControl onOtherBar = BuiltIn(host, otherBar, 5);

			// A new Id gives the control a new tag, which goes to the built-in entries with that Id
			// on its own bar only; every change counts.
			string oldTag = button.ControlTag;
			// The counter is read before any change, so the asserts measure increments whatever
			// its starting value is.
			int counter = button.UpdateCounter;
			Set(button, "Id", 5);
			Assert.NotEqual(oldTag, button.ControlTag);
			Assert.Equal(counter + 1, button.UpdateCounter);
			Assert.Equal(button.ControlTag, onBar.ControlTag);
			// onOtherBar keeps its old tag because its CommandBar is otherBar, and the button
			// lives on bar.
			Assert.NotEqual(button.ControlTag, onOtherBar.ControlTag);
			Set(button, "Caption", "Save");
			// The Id change counted once and the Caption change once more, so the counter stands
			// at its start plus two.
			Assert.Equal(counter + 2, button.UpdateCounter);

			// A built-in entry given that Id later takes the tag of the control, found inside the popup.
			Assert.Equal(button.ControlTag, BuiltIn(host, bar, 5).ControlTag);

			// Removing a bar drops it from the entries that point to it.
			host.DestroyComponent(otherBar);
			// DestroyComponent clears CommandBar only on entries that pointed at the destroyed
			// bar; onBar keeps bar.
			Assert.Null(onOtherBar.CommandBar);
			Assert.Same(bar, onBar.CommandBar);
		}

		[Fact]
		public void DesignersPlaceComponentsOnlyOnAModule()
		{
			// Every type here is created on the module and then refused on a root that is not a
			// module.
			Type[] types = { typeof(OBDELIXCommandBar), typeof(OBDELIXCommandBarButton), typeof(OBDELIXCommandBarPopup),
				typeof(OBDELIXCommandBarEdit), typeof(OBDELIXBuiltInControl), typeof(OBDELIXKeyboardShortcut),
				typeof(OBDELIXCommandBarAdvancedControl), typeof(OBDELIXRibbonTab) };
			IDesignerHost module = Load(typeof(DesignModule));
			// OtherRoot loads with the same plain root designer but is not a module, so each
			// component designer's root-type check fails.
			IDesignerHost other = Load(typeof(OtherRoot));
			foreach (Type type in types)
			{
				Assert.IsAssignableFrom(type, module.CreateComponent(type));
				Exception e = Record.Exception(() => other.CreateComponent(type));
				Assert.NotNull(e);
				// GetBaseException reaches the innermost exception, so the message check holds
				// whether or not the host wraps the designer's exception.
				Assert.Contains("It isn't possible to place the " + type.Name + " component here!", e.GetBaseException().Message);
			}
		}

		[Fact]
		public void CommandBarAndRibbonDesignersCarryTheirChildren()
		{
			IDesignerHost host = Load(typeof(DesignModule));
			OBDELIXCommandBar bar = (OBDELIXCommandBar)host.CreateComponent(typeof(OBDELIXCommandBar));
			OBDELIXCommandBarPopup outer = (OBDELIXCommandBarPopup)host.CreateComponent(typeof(OBDELIXCommandBarPopup));
			OBDELIXCommandBarPopup inner = (OBDELIXCommandBarPopup)host.CreateComponent(typeof(OBDELIXCommandBarPopup));
			OBDELIXCommandBarButton a = (OBDELIXCommandBarButton)host.CreateComponent(typeof(OBDELIXCommandBarButton));
			OBDELIXCommandBarButton b = (OBDELIXCommandBarButton)host.CreateComponent(typeof(OBDELIXCommandBarButton));
			OBDELIXCommandBarButton c = (OBDELIXCommandBarButton)host.CreateComponent(typeof(OBDELIXCommandBarButton));
			bar.Controls.Add(outer);
			outer.Controls.Add(a);
			outer.Controls.Add(inner);
			inner.Controls.Add(b);
			outer.Controls.Add(c);

			// A bar's AssociatedComponents holds only its direct controls: outer, but not a, b or
			// c.
			Assert.Equal(new object[] { outer }, Associated(host, bar));
			// A popup's list holds every control beneath it, depth first: a, then inner followed
			// by inner's own b, then c.
			Assert.Equal(new object[] { a, inner, b, c }, Associated(host, outer));

			// Changing the Controls does not count; other changes do.
			Set(bar, "Controls", bar.Controls);
			Set(outer, "Controls", outer.Controls);
			Assert.Equal(0, bar.UpdateCounter);
			Assert.Equal(0, outer.UpdateCounter);
			Set(bar, "CommandBarName", "Tools");
			Set(outer, "Caption", "More");
			Assert.Equal(1, bar.UpdateCounter);
			Assert.Equal(1, outer.UpdateCounter);

			// The name "ribbonTab1" is passed so that OnSetComponentDefaults has a name to copy
			// into Caption.
			OBDELIXRibbonTab tab = (OBDELIXRibbonTab)host.CreateComponent(typeof(OBDELIXRibbonTab), "ribbonTab1");
			OBDELIXRibbonGroup group = (OBDELIXRibbonGroup)host.CreateComponent(typeof(OBDELIXRibbonGroup));
			tab.Controls.Add(group);
			Assert.Equal(new object[] { group }, Associated(host, tab));

			// A new control is captioned with its name.
			ComponentDesigner designer = (ComponentDesigner)host.GetDesigner(tab);
			// OnSetComponentDefaults is called directly, since the test goes through
			// CreateComponent and not a toolbox drop.
			designer.OnSetComponentDefaults();
			Assert.Equal("ribbonTab1", tab.Caption);
		}

		[Fact]
		public void CollectionEditorsOfferTheirItemTypes()
		{
			IDesignerHost host = Load(typeof(DesignModule));
			OBDELIXCommandBar bar = (OBDELIXCommandBar)host.CreateComponent(typeof(OBDELIXCommandBar));
			OBDELIXRibbonTab tab = (OBDELIXRibbonTab)host.CreateComponent(typeof(OBDELIXRibbonTab));
			OBDELIXRibbonGroup group = (OBDELIXRibbonGroup)host.CreateComponent(typeof(OBDELIXRibbonGroup));

			// A tab's editor offers groups and nothing else, while a group's editor offers
			// controls such as buttons but never a nested group.
			Assert.Equal(new Type[] { typeof(OBDELIXRibbonGroup) }, ItemTypes(tab, "Controls"));
			Assert.Contains(typeof(OBDELIXRibbonButton), ItemTypes(group, "Controls"));
			Assert.DoesNotContain(typeof(OBDELIXRibbonGroup), ItemTypes(group, "Controls"));
			// A command bar offers exactly these six control types, in this order.
			Assert.Equal(new Type[] { typeof(OBDELIXCommandBarButton), typeof(OBDELIXCommandBarPopup), typeof(OBDELIXCommandBarEdit),
				typeof(OBDELIXCommandBarComboBox), typeof(OBDELIXCommandBarDropDownList), typeof(OBDELIXCommandBarAdvancedControl) },
				ItemTypes(bar, "Controls"));
			Assert.Equal(new Type[] { typeof(OBDELIXRibbonItem) }, ItemTypes(new OBDELIXRibbonComboBox(), "Items"));
			Assert.Equal(new Type[] { typeof(OBDELIXTaskPane) }, ItemTypes(host.RootComponent, "TaskPanes"));
		}

		[Fact]
		public void TypeConvertersShowAndParseTheirValues()
		{
			OBDELIXOlInspectorCommandBar inspectorBar = new OBDELIXOlInspectorCommandBar();
			PropertyDescriptor itemTypes = TypeDescriptor.GetProperties(inspectorBar)["ItemTypes"];
			Assert.Equal(OBDELIXOlInspectorItemTypes.olMail | OBDELIXOlInspectorItemTypes.olReport,
				itemTypes.Converter.ConvertFrom(null, null, " report;;Mail;Nothing"));
			itemTypes.SetValue(inspectorBar, OBDELIXOlInspectorItemTypes.olReport | OBDELIXOlInspectorItemTypes.olRecipient);
			Assert.Equal("Recipient;Report", Show(inspectorBar, itemTypes));
			itemTypes.SetValue(inspectorBar, OBDELIXOlInspectorItemTypes.olUnknown);
			// olUnknown is not dropped as an empty set: it is shown by its own name.
			Assert.Equal("Unknown", Show(inspectorBar, itemTypes));

			OBDELIXTaskPane pane = new OBDELIXTaskPane();
			PropertyDescriptor windows = TypeDescriptor.GetProperties(pane)["OutlookWindows"];
			// This enum parses comma-separated names in any case and order, and olNone shows as
			// "(None)".
			Assert.Equal(ADXCTPOutlookWindow.olExplorers | ADXCTPOutlookWindow.olInspectors, windows.Converter.ConvertFrom(null, null, "inspectors, Explorers"));
			windows.SetValue(pane, ADXCTPOutlookWindow.olExplorers);
			Assert.Equal("Explorers", Show(pane, windows));
			windows.SetValue(pane, ADXCTPOutlookWindow.olNone);
			Assert.Equal("(None)", Show(pane, windows));

			OBDELIXRibbonTab tab = new OBDELIXRibbonTab();
			PropertyDescriptor context = TypeDescriptor.GetProperties(tab)["Context"];
			// Standard values are offered only when the context carries an instance; with a null
			// instance the converter says it has none.
			Assert.True(context.Converter.GetStandardValuesSupported(new Context(tab, context)));
			Assert.False(context.Converter.GetStandardValuesSupported(new Context(null, context)));
			Assert.Contains("Word.TabSetTableTools", context.Converter.GetStandardValues(new Context(tab, context)).Cast<string>());

			// An image index: "(none)" is -1, and the choices are the indexes of the module's images.
			IDesignerHost host = Load(typeof(DesignModule));
			// Two images give the indexes 0 and 1 that the standard values list after -1.
			ImageList images = new ImageList();
			images.Images.Add(new Bitmap(16, 16));
			images.Images.Add(new Bitmap(16, 16));
			((OBDELIXAddinModule)host.RootComponent).Images = images;
			OBDELIXCommandBarButton button = (OBDELIXCommandBarButton)host.CreateComponent(typeof(OBDELIXCommandBarButton));
			PropertyDescriptor image = TypeDescriptor.GetProperties(button)["Image"];
			Context imageContext = new Context(button, image);
			// "(None)" parses to -1 whatever its case, though -1 is written back as "(none)".
			Assert.Equal(-1, image.Converter.ConvertFrom(imageContext, null, "(None)"));
			Assert.Equal(1, image.Converter.ConvertFrom(imageContext, null, "1"));
			Assert.Equal("(none)", image.Converter.ConvertTo(imageContext, null, -1, typeof(string)));
			// The choices are -1 for none, then one index for each image in the module's
			// ImageList: -1, 0, 1.
			Assert.Equal(new object[] { -1, 0, 1 }, image.Converter.GetStandardValues(imageContext).Cast<object>());
		}

		private static IDesignerHost Load(Type rootType)
		{
			DesignSurface surface = new DesignSurface();
			// BeginLoad with a type makes the root component and its root designer; the host is
			// then taken from the surface's services.
			surface.BeginLoad(rootType);
			return (IDesignerHost)surface.GetService(typeof(IDesignerHost));
		}

		private static void Set(object component, string property, object value)
		{
			// SetValue on the descriptor, unlike assigning the property directly, goes through the
			// component's site, so the designers see the change.
			TypeDescriptor.GetProperties(component)[property].SetValue(component, value);
		}

		private static OBDELIXBuiltInControl BuiltIn(IDesignerHost host, OBDELIXCommandBar bar, int id)
		{
			OBDELIXBuiltInControl control = (OBDELIXBuiltInControl)host.CreateComponent(typeof(OBDELIXBuiltInControl));
			// CommandBar is set before Id, so when the Id changes the entry already knows which
			// bar to look in for a control with that Id.
			control.CommandBar = bar;
			Set(control, "Id", id);
			return control;
		}

		private static object[] Associated(IDesignerHost host, IComponent component)
		{
			// AssociatedComponents is only an ICollection; copying it into an array lets
			// Assert.Equal compare contents and order.
			return new ArrayList(((ComponentDesigner)host.GetDesigner(component)).AssociatedComponents).ToArray();
		}

		private static string Show(object instance, PropertyDescriptor property)
		{
			// The value passed is null, so Show's results depend on the converter reading the
			// current value through the context's instance and property.
			return (string)property.Converter.ConvertTo(new Context(instance, property), null, null, typeof(string));
		}

		/// <summary>
		/// The types the Add button of the property's collection editor offers.
		/// </summary>
		private static Type[] ItemTypes(object instance, string property)
		{
			PropertyDescriptor pd = TypeDescriptor.GetProperties(instance)[property];
			UITypeEditor editor = (UITypeEditor)pd.GetEditor(typeof(UITypeEditor));
			// CollectionEditor keeps its offered types in the non-public NewItemTypes property;
			// any other editor is asked through its own non-public GetItemTypes method, which
			// takes a context.
			if (editor is CollectionEditor)
				return (Type[])typeof(CollectionEditor).GetProperty("NewItemTypes", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(editor, null);
			return (Type[])editor.GetType().GetMethod("GetItemTypes", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(editor, new object[] { new Context(instance, pd) });
		}

		/// <summary>
		/// A module whose root designer is a plain one: the module designers stop at the licence
		/// check, and their base (ComponentDocumentDesigner) implements nothing in Mono's System.Design.
		/// </summary>
		[Designer(typeof(RootDesigner), typeof(IRootDesigner))]
		public class DesignModule : OBDELIXAddinModule
		{
		}

		[Designer(typeof(RootDesigner), typeof(IRootDesigner))]
		public class OtherRoot : Component
		{
		}

		/// <summary>
		/// A minimal IRootDesigner: the tests open no view, so GetView returns null and only the
		/// default view technology is declared.
		/// </summary>
		public class RootDesigner : ComponentDesigner, IRootDesigner
		{
			public ViewTechnology[] SupportedTechnologies { get { return new ViewTechnology[] { ViewTechnology.Default }; } }
			public object GetView(ViewTechnology technology) { return null; }
		}
	}
}
