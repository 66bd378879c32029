/*
 * Design-time behaviour for the command-bar components of an add-in: one ComponentDesigner per
 * component type, each bound to a single component in Initialize. Every designer refuses placement
 * unless the designer host's root component is an OBDELIXAddinModule or
 * OBDELIXAddinAdditionalModule, and most then subscribe to the host's IComponentChangeService.
 * Just before a control's Id changes, its ControlTag gets a fresh GUID string; once a change
 * lands, the control's UpdateCounter is raised and its ControlTag is copied to every
 * OBDELIXBuiltInControl in the root container that points at the same command bar with the same
 * Id. The built-in control designer pulls the tag the other way, from the matching control found
 * by Id inside its command bar. Handlers rely on the fields set in Initialize, and Dispose removes
 * the subscriptions that Initialize added.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.ComponentModel.Design;

namespace ObroVik.MSO
{
	/// <summary>
	/// Designer for an OBDELIXCommandBarControl that keeps built-in controls sharing its Id and
	/// command bar in step with its ControlTag.
	/// </summary>
	internal class OBDELIXCommandBarControlDesigner: ComponentDesigner 
	{
		/// <summary>
		/// Container of the root module. It is filled in Initialize and scanned for
		/// OBDELIXBuiltInControl instances after Id or ControlTag changes.
		/// </summary>
		private IContainer container = null;
		private OBDELIXCommandBarControl commandBarControl = null;
		/// <summary>
		/// Kept so that Dispose can detach from the same service instance Initialize attached to.
		/// It stays null if the host offers no such service, and then no handler ever runs.
		/// </summary>
		private IComponentChangeService iComponentChangeService = null;
		public OBDELIXCommandBarControlDesigner()
		{}
		/// <summary>
		/// Binds the designer to its component, checks the root component and records its
		/// container, then hooks the change events. Placement is rejected by an exception before
		/// any event subscription happens.
		/// </summary>
		public override void Initialize(IComponent component)
		{
			base.Initialize(component); 
			IDesignerHost iDesignerHost = (IDesignerHost) GetService(typeof(IDesignerHost));
			commandBarControl = component as OBDELIXCommandBarControl;
			
			// Only the two add-in module types are accepted as root. Their Container supplies the
			// component list that the change handler searches.
			if(iDesignerHost.RootComponent is OBDELIXAddinModule)
			{
				container = (iDesignerHost.RootComponent as OBDELIXAddinModule).Container;
			}
			else if(iDesignerHost.RootComponent is OBDELIXAddinAdditionalModule)
			{
				container = (iDesignerHost.RootComponent as OBDELIXAddinAdditionalModule).Container;
			}
			else
			{
				throw new Exception("It isn't possible to place the OBDELIXCommandBarControl component here!");
			}

			// Change notifications arrive for every component on the design surface, so each
			// handler below first filters on its own component.
			iComponentChangeService = (IComponentChangeService) GetService(typeof(IComponentChangeService));
			if(iComponentChangeService != null)
			{
				iComponentChangeService.ComponentChanged += new ComponentChangedEventHandler(ComponentPropertyChanged);
				iComponentChangeService.ComponentChanging += new ComponentChangingEventHandler(ComponentPropertyChanging);
				iComponentChangeService.ComponentRemoved += new ComponentEventHandler(ComponentRemoved);
			}
		}
		public void ComponentRemoved(object sender, ComponentEventArgs e)
		{
		}
		/// <summary>
		/// Runs before the new value is stored. Changing Id first gives the control a brand-new
		/// ControlTag, so a renumbered control does not keep the tag it had under its old Id.
		/// </summary>
		protected virtual void ComponentPropertyChanging(object sender, ComponentChangingEventArgs e)
		{
			// A null Member means a change to the component as a whole with no specific property,
			// which none of these handlers acts on.
			if(e.Member == null)
				return;

			// This check also requires a recorded container, unlike the equivalent checks in the
			// other designers.
			if(e.Component.Equals(commandBarControl) && container != null && Globals.CompareOBDELIXStrings(e.Member.Name, "Id"))
			{
				commandBarControl.ControlTag = System.Guid.NewGuid().ToString();
			}
		}
		/// <summary>
		/// Runs after a property of this control has been committed. Any named member change
		/// increments UpdateCounter; changes to Id or ControlTag also push the tag out to matching
		/// built-in controls.
		/// </summary>
		public void ComponentPropertyChanged(object sender, ComponentChangedEventArgs e)
		{
			if(e.Member == null)
				return;

			if(e.Component.Equals(commandBarControl))
			{
				// Counts every property change on the control, whichever member it was.
				commandBarControl.UpdateCounter = commandBarControl.UpdateCounter + 1;
				if(container != null)
				{
					// Only Id and ControlTag affect which built-in controls match and which tag
					// they receive. Because Changing has already stored a new GUID when Id
					// changes, that fresh tag is what gets copied here.
					if(Globals.CompareOBDELIXStrings(e.Member.Name, "Id") || Globals.CompareOBDELIXStrings(e.Member.Name, "ControlTag"))
					{
						OBDELIXCommandBar obdelixCommandBar = commandBarControl.GetCommandBar();
						if(obdelixCommandBar != null)
						{
							OBDELIXBuiltInControl obdelixBuiltInControl;
							// Linear scan of every component in the root container. The
							// non-built-in ones are skipped by the type test.
							for (int i = 0; i < container.Components.Count; ++i)
							{
								if (container.Components[i] is OBDELIXBuiltInControl)
								{
									obdelixBuiltInControl = container.Components[i] as OBDELIXBuiltInControl;
									// A built-in control receives the tag only when all three
									// conditions hold. For example, with this control at Id 5 on
									// bar B, a built-in control at Id 5 on bar B is updated, one
									// at Id 5 on another bar is not, and one with no bar is not.
									if (obdelixBuiltInControl.CommandBar != null && obdelixBuiltInControl.CommandBar.Equals(obdelixCommandBar) && obdelixBuiltInControl.Id == commandBarControl.Id)
									{
										obdelixBuiltInControl.ControlTag = commandBarControl.ControlTag;
									}
								}
							}
						}
					}
				}
			}
		}
		/// <summary>
		/// Removing newly built delegates works because delegates compare equal when they share
		/// target and method. This detaches exactly the handlers that Initialize attached.
		/// </summary>
		protected override void Dispose(bool disposing)   
		{
			if(iComponentChangeService != null)
			{
				iComponentChangeService.ComponentChanged -= new ComponentChangedEventHandler(ComponentPropertyChanged);
				iComponentChangeService.ComponentChanging -= new ComponentChangingEventHandler(ComponentPropertyChanging);
				iComponentChangeService.ComponentRemoved -= new ComponentEventHandler(ComponentRemoved);
			}
			base.Dispose(disposing);
		}
	}

	/// <summary>
	/// Designer for OBDELIXCommandBarButton. It follows the same tag-propagation scheme as the
	/// control designer and also gives a new button a default caption.
	/// </summary>
	internal class OBDELIXCommandBarButtonDesigner: ComponentDesigner 
	{
		private IContainer container = null;
		private OBDELIXCommandBarButton commandBarButton = null;
		private IComponentChangeService iComponentChangeService = null;
		public OBDELIXCommandBarButtonDesigner()
		{}
		public override void Initialize(IComponent component)
		{
			base.Initialize(component); 
			IDesignerHost iDesignerHost = (IDesignerHost) GetService(typeof(IDesignerHost));
			commandBarButton = component as OBDELIXCommandBarButton;
			
			if(iDesignerHost.RootComponent is OBDELIXAddinModule)
			{
				container = (iDesignerHost.RootComponent as OBDELIXAddinModule).Container;
			}
			else if(iDesignerHost.RootComponent is OBDELIXAddinAdditionalModule)
			{
				container = (iDesignerHost.RootComponent as OBDELIXAddinAdditionalModule).Container;
			}
			else
			{
				throw new Exception("It isn't possible to place the OBDELIXCommandBarButton component here!");
			}
			
			iComponentChangeService = (IComponentChangeService) GetService(typeof(IComponentChangeService));
			if(iComponentChangeService != null)
			{
				iComponentChangeService.ComponentChanged += new ComponentChangedEventHandler(ComponentPropertyChanged);
				iComponentChangeService.ComponentChanging += new ComponentChangingEventHandler(ComponentPropertyChanging);
				iComponentChangeService.ComponentRemoved += new ComponentEventHandler(ComponentRemoved);
			}
		}
		public void ComponentRemoved(object sender, ComponentEventArgs e)
		{
		}
		protected virtual void ComponentPropertyChanging(object sender, ComponentChangingEventArgs e)
		{
			if(e.Member == null)
				return;

			// Unlike the control designer, this check does not look at the container, so any Id
			// change on the button regenerates its tag.
			if(e.Component.Equals(commandBarButton) && Globals.CompareOBDELIXStrings(e.Member.Name, "Id"))
			{
				commandBarButton.ControlTag = System.Guid.NewGuid().ToString();
			}
		}
		public void ComponentPropertyChanged(object sender, ComponentChangedEventArgs e)
		{
			if(e.Member == null)
				return;

			if(e.Component.Equals(commandBarButton))
			{
				commandBarButton.UpdateCounter = commandBarButton.UpdateCounter + 1;
				if(container != null)
				{
					if(Globals.CompareOBDELIXStrings(e.Member.Name, "Id") || Globals.CompareOBDELIXStrings(e.Member.Name, "ControlTag"))
					{
						OBDELIXCommandBar obdelixCommandBar = commandBarButton.GetCommandBar();
						if(obdelixCommandBar != null)
						{
							OBDELIXBuiltInControl obdelixBuiltInControl;
							for (int i = 0; i < container.Components.Count; ++i)
							{
								if (container.Components[i] is OBDELIXBuiltInControl)
								{
									obdelixBuiltInControl = container.Components[i] as OBDELIXBuiltInControl;
									if (obdelixBuiltInControl.CommandBar != null && obdelixBuiltInControl.CommandBar.Equals(obdelixCommandBar) && obdelixBuiltInControl.Id == commandBarButton.Id)
									{
										obdelixBuiltInControl.ControlTag = commandBarButton.ControlTag;
									}
								}
							}
						}
					}
				}
			}
		}
		/// <summary>
		/// Called when a new button is first created on the surface. The caption starts out as the
		/// site name the designer assigned, before the base defaults are applied.
		/// </summary>
		public override void OnSetComponentDefaults()
		{
			commandBarButton.Caption = commandBarButton.Site.Name;
			base.OnSetComponentDefaults();
		}
		protected override void Dispose(bool disposing)   
		{
			if(iComponentChangeService != null)
			{
				iComponentChangeService.ComponentChanged -= new ComponentChangedEventHandler(ComponentPropertyChanged);
				iComponentChangeService.ComponentChanging -= new ComponentChangingEventHandler(ComponentPropertyChanging);
				iComponentChangeService.ComponentRemoved -= new ComponentEventHandler(ComponentRemoved);
			}
			base.Dispose(disposing);
		}
	}

	/// <summary>
	/// Designer for OBDELIXCommandBarPopup. It exposes the popup's nested controls as associated
	/// components and counts property changes; it does no tag propagation and records no container.
	/// </summary>
	internal class OBDELIXCommandBarPopupDesigner: ComponentDesigner 
	{
		private OBDELIXCommandBarPopup commandBarPopup = null;
		private IComponentChangeService iComponentChangeService = null;
		public OBDELIXCommandBarPopupDesigner()
		{}
		/// <summary>
		/// Depth-first walk that appends each control and then, for a popup with children, that
		/// popup's children. The order is parent before children, and siblings stay in collection
		/// order.
		/// </summary>
		private void AddControls(OBDELIXCommandBarPopupControlCollection controls, ArrayList components)
		{
			foreach(OBDELIXCommandBarControl control in controls)
			{
				components.Add(control);
				if(control is OBDELIXCommandBarPopup && (control as OBDELIXCommandBarPopup).Controls.Count > 0)
				{
					AddControls((control as OBDELIXCommandBarPopup).Controls, components);
				}
			}
		}
		/// <summary>
		/// Gives the design surface the whole tree of controls nested under this popup, so they are
		/// treated as belonging with it. For children [A, P(B, C), D], where P is a popup, the
		/// result is A, P, B, C, D.
		/// </summary>
		public override ICollection AssociatedComponents
		{
			get
			{
				// The initial capacity covers only the direct children. The ArrayList grows as
				// nested controls are added.
				ArrayList components = new ArrayList(commandBarPopup.Controls.Count);
				foreach(OBDELIXCommandBarControl control in commandBarPopup.Controls)
				{
					components.Add(control);
					if(control is OBDELIXCommandBarPopup && (control as OBDELIXCommandBarPopup).Controls.Count > 0)
					{
						AddControls((control as OBDELIXCommandBarPopup).Controls, components);
					}
				}
				return components;
			}
		}
		public override void Initialize(IComponent component)
		{
			base.Initialize(component); 
			IDesignerHost iDesignerHost = (IDesignerHost) GetService(typeof(IDesignerHost));
			commandBarPopup = component as OBDELIXCommandBarPopup;
			
			// The root check here only validates placement, since this designer never uses the
			// container.
			if(!(iDesignerHost.RootComponent is OBDELIXAddinModule || iDesignerHost.RootComponent is OBDELIXAddinAdditionalModule))
			{
				throw new Exception("It isn't possible to place the OBDELIXCommandBarPopup component here!");
			}
			
			iComponentChangeService = (IComponentChangeService) GetService(typeof(IComponentChangeService));
			if(iComponentChangeService != null)
			{
				// Only ComponentChanged is hooked; this designer has no Id or tag logic.
				iComponentChangeService.ComponentChanged += new ComponentChangedEventHandler(ComponentPropertyChanged);
			}
		}
		public void ComponentPropertyChanged(object sender, ComponentChangedEventArgs e)
		{
			if(e.Member == null)
				return;

			// Every named change except Controls raises the counter, so adding or removing child
			// controls does not count as a change to the popup itself. The comparison is by
			// reference.
			if(commandBarPopup == e.Component && !Globals.CompareOBDELIXStrings(e.Member.Name, "Controls"))
			{
				commandBarPopup.UpdateCounter = commandBarPopup.UpdateCounter + 1;
			}
		}
		public override void OnSetComponentDefaults()
		{
			// A new popup's caption starts out as its site name.
			commandBarPopup.Caption = commandBarPopup.Site.Name;
			base.OnSetComponentDefaults();
		}
		protected override void Dispose(bool disposing)   
		{
			if(iComponentChangeService != null)
			{
				iComponentChangeService.ComponentChanged -= new ComponentChangedEventHandler(ComponentPropertyChanged);
			}
			base.Dispose(disposing);
		}
	}

	/// <summary>
	/// Designer for OBDELIXBuiltInControl. It pulls ControlTag from the command-bar control with
	/// the same Id and drops its command-bar reference when that bar is removed from the surface.
	/// </summary>
	internal class OBDELIXBuiltInControlDesigner: ComponentDesigner 
	{
		/// <summary>
		/// The built-in control this designer edits. It is set in Initialize and read by every
		/// handler.
		/// </summary>
		private OBDELIXBuiltInControl instance = null;
		private IComponentChangeService iComponentChangeService = null;
		public OBDELIXBuiltInControlDesigner()
		{}
		public override void Initialize(IComponent component)
		{
			base.Initialize(component); 
			IDesignerHost iDesignerHost = (IDesignerHost) GetService(typeof(IDesignerHost));
			instance = component as OBDELIXBuiltInControl;
			
			if(!(iDesignerHost.RootComponent is OBDELIXAddinModule || iDesignerHost.RootComponent is OBDELIXAddinAdditionalModule))
			{
				throw new Exception("It isn't possible to place the OBDELIXBuiltInControl component here!");
			}
			
			iComponentChangeService = (IComponentChangeService) GetService(typeof(IComponentChangeService));
			if(iComponentChangeService != null)
			{
				// Unlike the other designers, this one also reacts to removals, which lets it
				// clear a reference to a deleted command bar.
				iComponentChangeService.ComponentRemoved += new ComponentEventHandler(ComponentRemoved);
				iComponentChangeService.ComponentChanged += new ComponentChangedEventHandler(ComponentPropertyChanged);
				iComponentChangeService.ComponentChanging += new ComponentChangingEventHandler(ComponentPropertyChanging);
			}
		}
		/// <summary>
		/// When the removed component is the very command bar this built-in control points at, the
		/// reference is cleared. Removals of any other component leave it untouched.
		/// </summary>
		public void ComponentRemoved(object sender, ComponentEventArgs e)
		{
			if (e.Component is OBDELIXCommandBar && instance.CommandBar == e.Component)
			{
				instance.CommandBar = null;
			}
		}
		/// <summary>
		/// Depth-first search for the first control with the given Id, descending into popups. The
		/// loop stops as soon as a match is found, and a null return means no control in the tree
		/// has that Id.
		/// </summary>
		private OBDELIXCommandBarControl FindControlById(OBDELIXBaseControlCollection controls, int id)
		{
			int i = 0;
			OBDELIXCommandBarControl control = null;
			// The control == null test ends the scan right after a hit, including one found inside
			// a nested popup.
			while (i < controls.Count && control == null)
			{
				if (controls[i].Id == id)
				{
					control = controls[i];
				}
				else if (controls[i] is OBDELIXCommandBarPopup)
				{
					control = FindControlById((controls[i] as OBDELIXCommandBarPopup).Controls, id);
				}
				i += 1;
			}
			return control;
		}
		/// <summary>
		/// When Id is about to change, the built-in control first gets a fresh GUID tag. The
		/// Changed handler may then replace it with the tag of a matching command-bar control.
		/// </summary>
		protected virtual void ComponentPropertyChanging(object sender, ComponentChangingEventArgs e)
		{
			if(e.Member == null)
				return;

			if(e.Component.Equals(instance) && Globals.CompareOBDELIXStrings(e.Member.Name, "Id"))
			{
				instance.ControlTag = System.Guid.NewGuid().ToString();
			}
		}
		/// <summary>
		/// After this built-in control's Id or ControlTag changes, its tag is overwritten with the
		/// tag of the command-bar control that has the same Id. This is the reverse of the other
		/// designers, which push their tag onto built-in controls.
		/// </summary>
		protected virtual void ComponentPropertyChanged(object sender, ComponentChangedEventArgs e)
		{
			if(e.Member == null)
				return;
			
			if(e.Component.Equals(instance))
			{
				if(Globals.CompareOBDELIXStrings(e.Member.Name, "Id") || Globals.CompareOBDELIXStrings(e.Member.Name, "ControlTag"))
				{
					// Any exception raised during the lookup is swallowed, so the built-in control
					// keeps whatever tag it had.
					try
					{
						// Without an assigned command bar there is nothing to match against, and
						// the tag stays as set.
						OBDELIXCommandBar obdelixCommandBar = instance.CommandBar;
						if(obdelixCommandBar != null)
						{
							int id = (e.Component as OBDELIXBuiltInControl).Id;
							// The Id passed in is the built-in control's current,
							// already-committed Id.
							OBDELIXCommandBarControl control = FindControlById(obdelixCommandBar.Controls, id);
							if (control != null)
							{
								// If no control has that Id, the GUID stored by the Changing
								// handler stays in place.
								instance.ControlTag = control.ControlTag;
							}
						}
					}
					catch {} //just in case
				}
			}
		}
		
		protected override void Dispose(bool disposing)   
		{
			if(iComponentChangeService != null)
			{
				iComponentChangeService.ComponentChanged -= new ComponentChangedEventHandler(ComponentPropertyChanged);
				iComponentChangeService.ComponentChanging -= new ComponentChangingEventHandler(ComponentPropertyChanging);
				iComponentChangeService.ComponentRemoved -= new ComponentEventHandler(ComponentRemoved);
			}
			base.Dispose(disposing);
		}
	}

	/// <summary>
	/// Designer for the shortcuts component. It only enforces that the component sits on one of the
	/// two add-in module roots.
	/// </summary>
	internal class OBDELIXShortcutsDesigner : ComponentDesigner
	{
		public OBDELIXShortcutsDesigner()
		{}

		public override void Initialize(IComponent component)
		{
			base.Initialize (component);
			
			IDesignerHost iDesignerHost = (IDesignerHost) GetService(typeof(IDesignerHost));
			if(!(iDesignerHost.RootComponent is OBDELIXAddinModule || iDesignerHost.RootComponent is OBDELIXAddinAdditionalModule))
			{
				// The message is built from the component's runtime type name, so it names
				// whatever component type this designer is attached to.
				throw new Exception("It isn't possible to place the " + component.GetType().Name + " component here!");
			}
		} 

		/// <summary>
		/// There are no subscriptions to undo, so disposal only defers to the base class.
		/// </summary>
		protected override void Dispose(bool disposing)   
		{
			base.Dispose(disposing);
		}
	}

    /// <summary>
    /// Designer for OBDELIXCommandBarEdit. It uses the same tag-propagation scheme as the button
    /// designer but does not listen for component removals.
    /// </summary>
    internal class OBDELIXCommandBarEditDesigner : ComponentDesigner
    {
        private IContainer container = null;
        private OBDELIXCommandBarEdit commandBarEdit = null;
        private IComponentChangeService iComponentChangeService = null;
        public OBDELIXCommandBarEditDesigner()
        { }
        public override void Initialize(IComponent component)
        {
            base.Initialize(component);

            // The service is fetched with as rather than a cast, so a host that is not an
            // IDesignerHost yields null instead of an InvalidCastException at this line.
            IDesignerHost iDesignerHost = GetService(typeof(IDesignerHost)) as IDesignerHost;
            commandBarEdit = component as OBDELIXCommandBarEdit;

            if (iDesignerHost.RootComponent is OBDELIXAddinModule)
            {
                container = (iDesignerHost.RootComponent as OBDELIXAddinModule).Container;
            }
            else if (iDesignerHost.RootComponent is OBDELIXAddinAdditionalModule)
            {
                container = (iDesignerHost.RootComponent as OBDELIXAddinAdditionalModule).Container;
            }
            else
            {
                throw new Exception("It isn't possible to place the OBDELIXCommandBarEdit component here!");
            }

            // Only Changed and Changing are hooked here, matching the two removals in Dispose.
            iComponentChangeService = GetService(typeof(IComponentChangeService)) as IComponentChangeService;
            if (iComponentChangeService != null)
            {
                iComponentChangeService.ComponentChanged += new ComponentChangedEventHandler(ComponentPropertyChanged);
                iComponentChangeService.ComponentChanging += new ComponentChangingEventHandler(ComponentPropertyChanging);
            }
        }
        /// <summary>
        /// As with the button, any Id change on the edit control regenerates its tag, with no
        /// container condition.
        /// </summary>
        protected virtual void ComponentPropertyChanging(object sender, ComponentChangingEventArgs e)
        {
            if (e.Member == null)
                return;

            if (e.Component.Equals(commandBarEdit) && Globals.CompareOBDELIXStrings(e.Member.Name, "Id"))
            {
                commandBarEdit.ControlTag = System.Guid.NewGuid().ToString();
            }
        }
        /// <summary>
        /// Increments UpdateCounter on every named change. On Id or ControlTag changes, copies the
        /// tag to built-in controls in the container on the same bar with the same Id.
        /// </summary>
        public void ComponentPropertyChanged(object sender, ComponentChangedEventArgs e)
        {
            if (e.Member == null)
                return;

            if (e.Component.Equals(commandBarEdit))
            {
                commandBarEdit.UpdateCounter = commandBarEdit.UpdateCounter + 1;
                if (container != null)
                {
                    if (Globals.CompareOBDELIXStrings(e.Member.Name, "Id") || Globals.CompareOBDELIXStrings(e.Member.Name, "ControlTag"))
                    {
                        OBDELIXCommandBar obdelixCommandBar = commandBarEdit.GetCommandBar();
                        if (obdelixCommandBar != null)
                        {
                            OBDELIXBuiltInControl obdelixBuiltInControl;
                            for (int i = 0; i < container.Components.Count; ++i)
                            {
                                if (container.Components[i] is OBDELIXBuiltInControl)
                                {
                                    obdelixBuiltInControl = container.Components[i] as OBDELIXBuiltInControl;
                                    if (obdelixBuiltInControl.CommandBar != null && obdelixBuiltInControl.CommandBar.Equals(obdelixCommandBar) && obdelixBuiltInControl.Id == commandBarEdit.Id)
                                    {
                                        obdelixBuiltInControl.ControlTag = commandBarEdit.ControlTag;
                                    }
                                }
                            }
                        }
                    }
                }
            }
        }
        /// <summary>
        /// A new edit control's caption starts out as its site name.
        /// </summary>
        public override void OnSetComponentDefaults()
        {
            commandBarEdit.Caption = commandBarEdit.Site.Name;
            base.OnSetComponentDefaults();
        }
        /// <summary>
        /// Removes only the two handlers that Initialize added.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (iComponentChangeService != null)
            {
                iComponentChangeService.ComponentChanged -= new ComponentChangedEventHandler(ComponentPropertyChanged);
                iComponentChangeService.ComponentChanging -= new ComponentChangingEventHandler(ComponentPropertyChanging);
            }
            base.Dispose(disposing);
        }
    }

    /// <summary>
    /// Designer for OBDELIXCommandBarComboBox. Its structure and behaviour are the same as the edit
    /// designer's, applied to the combo box.
    /// </summary>
    internal class OBDELIXCommandBarComboBoxDesigner : ComponentDesigner
    {
        private IContainer container = null;
        private OBDELIXCommandBarComboBox commandBarComboBox = null;
        private IComponentChangeService iComponentChangeService = null;
        public OBDELIXCommandBarComboBoxDesigner()
        { }
        /// <summary>
        /// Rejects placement outside the two module roots, records the root container and hooks
        /// Changed and Changing.
        /// </summary>
        public override void Initialize(IComponent component)
        {
            base.Initialize(component);

            IDesignerHost iDesignerHost = GetService(typeof(IDesignerHost)) as IDesignerHost;
            commandBarComboBox = component as OBDELIXCommandBarComboBox;

            if (iDesignerHost.RootComponent is OBDELIXAddinModule)
            {
                container = (iDesignerHost.RootComponent as OBDELIXAddinModule).Container;
            }
            else if (iDesignerHost.RootComponent is OBDELIXAddinAdditionalModule)
            {
                container = (iDesignerHost.RootComponent as OBDELIXAddinAdditionalModule).Container;
            }
            else
            {
                throw new Exception("It isn't possible to place the OBDELIXCommandBarComboBox component here!");
            }

            iComponentChangeService = GetService(typeof(IComponentChangeService)) as IComponentChangeService;
            if (iComponentChangeService != null)
            {
                iComponentChangeService.ComponentChanged += new ComponentChangedEventHandler(ComponentPropertyChanged);
                iComponentChangeService.ComponentChanging += new ComponentChangingEventHandler(ComponentPropertyChanging);
            }
        }
        /// <summary>
        /// A pending Id change gives the combo box a new GUID tag before the new Id is stored.
        /// </summary>
        protected virtual void ComponentPropertyChanging(object sender, ComponentChangingEventArgs e)
        {
            if (e.Member == null)
                return;

            if (e.Component.Equals(commandBarComboBox) && Globals.CompareOBDELIXStrings(e.Member.Name, "Id"))
            {
                commandBarComboBox.ControlTag = System.Guid.NewGuid().ToString();
            }
        }
        /// <summary>
        /// After a change, the counter is raised and, for Id or ControlTag, the combo box's tag is
        /// copied to the matching built-in controls in the container.
        /// </summary>
        public void ComponentPropertyChanged(object sender, ComponentChangedEventArgs e)
        {
            if (e.Member == null)
                return;

            if (e.Component.Equals(commandBarComboBox))
            {
                commandBarComboBox.UpdateCounter = commandBarComboBox.UpdateCounter + 1;
                if (container != null)
                {
                    if (Globals.CompareOBDELIXStrings(e.Member.Name, "Id") || Globals.CompareOBDELIXStrings(e.Member.Name, "ControlTag"))
                    {
                        OBDELIXCommandBar obdelixCommandBar = commandBarComboBox.GetCommandBar();
                        if (obdelixCommandBar != null)
                        {
                            OBDELIXBuiltInControl obdelixBuiltInControl;
                            for (int i = 0; i < container.Components.Count; ++i)
                            {
                                if (container.Components[i] is OBDELIXBuiltInControl)
                                {
                                    obdelixBuiltInControl = container.Components[i] as OBDELIXBuiltInControl;
                                    if (obdelixBuiltInControl.CommandBar != null && obdelixBuiltInControl.CommandBar.Equals(obdelixCommandBar) && obdelixBuiltInControl.Id == commandBarComboBox.Id)
                                    {
                                        obdelixBuiltInControl.ControlTag = commandBarComboBox.ControlTag;
                                    }
                                }
                            }
                        }
                    }
                }
            }
        }
        /// <summary>
        /// A new combo box's caption starts out as its site name.
        /// </summary>
        public override void OnSetComponentDefaults()
        {
            commandBarComboBox.Caption = commandBarComboBox.Site.Name;
            base.OnSetComponentDefaults();
        }
        protected override void Dispose(bool disposing)
        {
            if (iComponentChangeService != null)
            {
                iComponentChangeService.ComponentChanged -= new ComponentChangedEventHandler(ComponentPropertyChanged);
                iComponentChangeService.ComponentChanging -= new ComponentChangingEventHandler(ComponentPropertyChanging);
            }
            base.Dispose(disposing);
        }
    }

    /// <summary>
    /// Designer for OBDELIXCommandBarDropDownList. It applies the same scheme as the edit and combo
    /// box designers to the drop-down list.
    /// </summary>
    internal class OBDELIXCommandBarDropDownListDesigner : ComponentDesigner
    {
        private IContainer container = null;
        private OBDELIXCommandBarDropDownList commandBarDropDownList = null;
        private IComponentChangeService iComponentChangeService = null;
        public OBDELIXCommandBarDropDownListDesigner()
        { }
        /// <summary>
        /// Validates the root, records its container and subscribes to Changed and Changing;
        /// throwing here leaves no subscription behind.
        /// </summary>
        public override void Initialize(IComponent component)
        {
            base.Initialize(component);

            IDesignerHost iDesignerHost = GetService(typeof(IDesignerHost)) as IDesignerHost;
            commandBarDropDownList = component as OBDELIXCommandBarDropDownList;

            if (iDesignerHost.RootComponent is OBDELIXAddinModule)
            {
                container = (iDesignerHost.RootComponent as OBDELIXAddinModule).Container;
            }
            else if (iDesignerHost.RootComponent is OBDELIXAddinAdditionalModule)
            {
                container = (iDesignerHost.RootComponent as OBDELIXAddinAdditionalModule).Container;
            }
            else
            {
                throw new Exception("It isn't possible to place the OBDELIXCommandBarDropDownList component here!");
            }

            iComponentChangeService = GetService(typeof(IComponentChangeService)) as IComponentChangeService;
            if (iComponentChangeService != null)
            {
                iComponentChangeService.ComponentChanged += new ComponentChangedEventHandler(ComponentPropertyChanged);
                iComponentChangeService.ComponentChanging += new ComponentChangingEventHandler(ComponentPropertyChanging);
            }
        }
        /// <summary>
        /// The drop-down list receives a fresh GUID tag just before its Id is replaced.
        /// </summary>
        protected virtual void ComponentPropertyChanging(object sender, ComponentChangingEventArgs e)
        {
            if (e.Member == null)
                return;

            if (e.Component.Equals(commandBarDropDownList) && Globals.CompareOBDELIXStrings(e.Member.Name, "Id"))
            {
                commandBarDropDownList.ControlTag = System.Guid.NewGuid().ToString();
            }
        }
        /// <summary>
        /// Counts every named change; Id or ControlTag changes also propagate the tag to built-in
        /// controls.
        /// </summary>
        public void ComponentPropertyChanged(object sender, ComponentChangedEventArgs e)
        {
            if (e.Member == null)
                return;

            if (e.Component.Equals(commandBarDropDownList))
            {
                commandBarDropDownList.UpdateCounter = commandBarDropDownList.UpdateCounter + 1;
                if (container != null)
                {
                    if (Globals.CompareOBDELIXStrings(e.Member.Name, "Id") || Globals.CompareOBDELIXStrings(e.Member.Name, "ControlTag"))
                    {
                        OBDELIXCommandBar obdelixCommandBar = commandBarDropDownList.GetCommandBar();
                        if (obdelixCommandBar != null)
                        {
                            OBDELIXBuiltInControl obdelixBuiltInControl;
                            for (int i = 0; i < container.Components.Count; ++i)
                            {
                                if (container.Components[i] is OBDELIXBuiltInControl)
                                {
                                    obdelixBuiltInControl = container.Components[i] as OBDELIXBuiltInControl;
                                    // Matching needs a non-null command bar equal to this list's
                                    // bar and an equal Id. For a list at Id 12, only built-in
                                    // controls on the same bar with Id 12 receive its tag.
                                    if (obdelixBuiltInControl.CommandBar != null && obdelixBuiltInControl.CommandBar.Equals(obdelixCommandBar) && obdelixBuiltInControl.Id == commandBarDropDownList.Id)
                                    {
                                        obdelixBuiltInControl.ControlTag = commandBarDropDownList.ControlTag;
                                    }
                                }
                            }
                        }
                    }
                }
            }
        }
        /// <summary>
        /// A new drop-down list's caption starts out as its site name.
        /// </summary>
        public override void OnSetComponentDefaults()
        {
            commandBarDropDownList.Caption = commandBarDropDownList.Site.Name;
            base.OnSetComponentDefaults();
        }
        /// <summary>
        /// Detaches the Changed and Changing handlers before base disposal.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (iComponentChangeService != null)
            {
                iComponentChangeService.ComponentChanged -= new ComponentChangedEventHandler(ComponentPropertyChanged);
                iComponentChangeService.ComponentChanging -= new ComponentChangingEventHandler(ComponentPropertyChanging);
            }
            base.Dispose(disposing);
        }
    }
}
