/*
 * Routes Office ribbon callbacks to the add-in's ribbon components, and also lets the module act
 * as a COM connection point container with its own enumerator. Every callback finds its component
 * the same way. It removes "_wrapped" from the control ID and looks the result up in
 * allRibbonControls. Only on a miss does it ask FindMsoControl to match a built-in control by
 * IdMso, passing the control's Context so Outlook inspectors can be filtered by item type. Getters
 * return one property of the component, or a fixed default; action callbacks wrap their arguments
 * in event args and call DoAction. The connection point code keeps one cursor, currentConnection,
 * shared by Next, Skip, Reset and every clone.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms ;
using System.Runtime.InteropServices;
using Extensibility;

namespace ObroVik.MSO
{
	public partial class OBDELIXAddinModule : System.ComponentModel.Component,
		Extensibility.IDTExtensibility2,
		ICustomTaskPaneConsumer,
		IRibbonExtensibility,
		IFormRegionStartup,
		System.Runtime.InteropServices.UCOMIConnectionPointContainer,
		System.Runtime.InteropServices.UCOMIEnumConnectionPoints
	{
#region RibbonX_Methods

        /// <summary>
        /// Finds the component registered for a built-in Office control whose IdMso equals id. It
        /// scans msoRibbonIds in order and returns the first acceptable entry, or null. Under
        /// Outlook the context must be an inspector, and an entry must also carry a Ribbons bit for
        /// the open item's message class, so one IdMso can be served by different components on
        /// different item types. When repurposed is true, only an OBDELIXRibbonCommand is accepted.
        /// </summary>
        private IADXRibbonComponent FindMsoControl(string id, object context, bool repurposed)
        {
            IADXRibbonComponent MsoCtrl;

            // Outlook needs the item type, so it depends on the context. An Outlook context that
            // is not an IOlInspector, including a null context, skips the search and the method
            // returns null.
            if (HostType == OBDELIXOfficeHostApp.ohaOutlook)
            {
                IOlInspector ins = context as IOlInspector;

                if (ins != null)
                {
                    // sMsgClass starts empty so that if reading the item or its class throws, the
                    // exception is swallowed and the loop below still runs, just with an empty
                    // class string.
                    object currentItem = null;
                    IADXRibbonComponent rec;
                    string sMsgClass = string.Empty;
                    try
                    {
                        // CurrentItem and MessageClass are read by late binding through
                        // InvokeMember, so any inspector and item that expose those property names
                        // by reflection will work.
                        currentItem = ins.GetType().InvokeMember("CurrentItem", BindingFlags.GetProperty, null, ins, null);
                        sMsgClass = Convert.ToString(currentItem.GetType().InvokeMember("MessageClass", BindingFlags.GetProperty, null, currentItem, null));
                    }
                    catch
                    {
                    }
                    finally
                    {
                        // Only the item read here is released. The inspector arrived as the
                        // callback context and is released by the calling callback after this
                        // method returns.
                        if (currentItem != null) Globals.ReleaseComObject(currentItem);
                    }

                    // Entries are tested in list order, and the first one that passes the IdMso
                    // check, the message-class mask and, when repurposed, the command check wins.
                    // A match that fails the command check lets the loop go on to later entries
                    // with the same IdMso.
                    for (int i = 0; i < msoRibbonIds.Count; i++)
                    {
                        // rec is cleared on each pass so that an entry accepted earlier but
                        // rejected by the command check is not carried into the test of the next
                        // entry.
                        rec = null;
                        MsoCtrl = msoRibbonIds[i] as IADXRibbonComponent;
                        // The IdMso check comes first; message classes are only looked at for
                        // entries that already name the requested built-in control.
                        if (Globals.CompareOBDELIXStrings(MsoCtrl.IdMso, id))
                        {
                            // A result of 0 is taken as the class starting with the given text, so
                            // the order of this chain matters: a longer prefix must be tested
                            // before a shorter one it begins with, as IPM.Post.Rss is before
                            // IPM.Post. Only the first matching prefix is used, and its mask is
                            // then ANDed with the entry's Ribbons flags.
                            if (Globals.IndexOfOBDELIXString(sMsgClass, "IPM.Note") == 0)
                            {
                                // Ribbons is cast to long so it can be masked with a long literal.
                                // Mask 3 keeps bits 0 and 1: Ribbons of 2 gives 2 & 3 = 2 and is
                                // accepted, while Ribbons of 4 gives 0 and is not.
                                if (((long)MsoCtrl.Ribbons & 3L) != 0)
                                    rec = MsoCtrl;
                            }
                            else if (Globals.IndexOfOBDELIXString(sMsgClass, "IPM.Schedule.Meeting.Request") == 0)
                            {
                                // Mask 12 is 4 + 8, bits 2 and 3. It overlaps the mask 4 used for
                                // canceled meetings, so an entry with bit 2 alone is accepted for
                                // both request and canceled classes.
                                if (((long)MsoCtrl.Ribbons & 12L) != 0)
                                    rec = MsoCtrl;
                            }
                            else if (Globals.IndexOfOBDELIXString(sMsgClass, "IPM.Schedule.Meeting.Canceled") == 0)
                            {
                                if (((long)MsoCtrl.Ribbons & 4L) != 0)
                                    rec = MsoCtrl;
                            }
                            else if ((Globals.IndexOfOBDELIXString(sMsgClass, "IPM.Appointment") == 0) || (Globals.IndexOfOBDELIXString(sMsgClass, "IPM.OLE.CLASS.{00061055-0000-0000-C000-000000000046}") == 0))
                            {
                                // This mask, 16 (bit 4), is reached for either of the two class
                                // prefixes in the condition above; both kinds of item share the
                                // single bit.
                                if (((long)MsoCtrl.Ribbons & 16L) != 0)
                                    rec = MsoCtrl;
                            }
                            else if (Globals.IndexOfOBDELIXString(sMsgClass, "IPM.Contact") == 0)
                            {
                                // From here through IPM.Resend each class maps to one bit that
                                // doubles each step: 32, 64, 128, 256, 512 and 1024 are bits 5
                                // through 10.
                                if (((long)MsoCtrl.Ribbons & 32L) != 0)
                                    rec = MsoCtrl;
                            }
                            else if (Globals.IndexOfOBDELIXString(sMsgClass, "IPM.Activity") == 0)
                            {
                                if (((long)MsoCtrl.Ribbons & 64L) != 0)
                                    rec = MsoCtrl;
                            }
                            else if (Globals.IndexOfOBDELIXString(sMsgClass, "IPM.Task") == 0)
                            {
                                if (((long)MsoCtrl.Ribbons & 128L) != 0)
                                    rec = MsoCtrl;
                            }
                            else if (Globals.IndexOfOBDELIXString(sMsgClass, "IPM.DistList") == 0)
                            {
                                if (((long)MsoCtrl.Ribbons & 256L) != 0)
                                    rec = MsoCtrl;
                            }
                            else if (Globals.IndexOfOBDELIXString(sMsgClass, "IPM.Report") == 0)
                            {
                                if (((long)MsoCtrl.Ribbons & 512L) != 0)
                                    rec = MsoCtrl;
                            }
                            else if (Globals.IndexOfOBDELIXString(sMsgClass, "IPM.Resend") == 0)
                            {
                                if (((long)MsoCtrl.Ribbons & 1024L) != 0)
                                    rec = MsoCtrl;
                            }
                            else if (Globals.IndexOfOBDELIXString(sMsgClass, "IPM.Schedule.Meeting.Resp") == 0)
                            {
                                // 14336 is 2048 + 4096 + 8192, bits 11 to 13. An entry with any
                                // one of those three bits is accepted for every class that starts
                                // with IPM.Schedule.Meeting.Resp.
                                if (((long)MsoCtrl.Ribbons & 14336L) != 0)
                                    rec = MsoCtrl;
                            }
                            else if (Globals.IndexOfOBDELIXString(sMsgClass, "IPM.Post.Rss") == 0)
                            {
                                // If this test came after IPM.Post, an RSS class would match the
                                // shorter prefix first and be masked with 98304 instead of 16384
                                // (bit 14).
                                if (((long)MsoCtrl.Ribbons & 16384L) != 0)
                                    rec = MsoCtrl;
                            }
                            else if (Globals.IndexOfOBDELIXString(sMsgClass, "IPM.Post") == 0)
                            {
                                // 98304 is 32768 + 65536, bits 15 and 16.
                                if (((long)MsoCtrl.Ribbons & 98304L) != 0)
                                    rec = MsoCtrl;
                            }
                            else if (Globals.IndexOfOBDELIXString(sMsgClass, "IPM.Sharing") == 0)
                            {
                                // 393216 is 131072 + 262144, bits 17 and 18. A class that matches
                                // none of the prefixes, including the empty string left by a
                                // failed read, leaves rec null, so that entry is passed over.
                                if (((long)MsoCtrl.Ribbons & 393216L) != 0)
                                    rec = MsoCtrl;
                            }
                        }
                        // This check is reached on every pass. For entries whose IdMso did not
                        // match, rec is still null and nothing is returned.
                        if (rec != null)
                        {
                            // repurposed controls must be of the command type
                            if (repurposed)
                            {
                                // A non-command match under a repurposed callback is not returned;
                                // control falls through and the loop keeps searching.
                                if (rec is OBDELIXRibbonCommand)
                                    return rec;
                            }
                            else
                                return rec;
                        }
                    }
                }
            }
            else
            {
                // For other hosts, the IdMso is compared, and a repurposed callback accepts only
                // command components, as in the Outlook branch.
                for (int i = 0; i < msoRibbonIds.Count; i++)
                {
                    // Here the context is not examined and the Ribbons flags play no part, so only
                    // the first suitable entry for an IdMso is ever returned, whatever window
                    // raised the callback.
                    MsoCtrl = msoRibbonIds[i] as IADXRibbonComponent;
                    if (Globals.CompareOBDELIXStrings(MsoCtrl.IdMso, id) && (!repurposed || MsoCtrl is OBDELIXRibbonCommand))
                        return MsoCtrl;
                }
            }

            // null means no built-in control fits. Each callback then falls back to its own
            // default value.
            return null;
        }

		/// <summary>
		/// Returns the key tip of the component behind a ribbon control, or an empty string when
		/// neither lookup finds one. Every callback below repeats this lookup-and-release pattern,
		/// so a change to the lookup or the release order has to be made in each of them.
		/// </summary>
		public string getKeytip_Callback(IRibbonControl control)
		{
            object ctx = null;
            try
            {
                string id = control.Id.Replace("_wrapped", string.Empty); // sometimes the host app screws up the IDs of the wrapped controls - clean that up
                // A null here, whether from the indexer or from the as cast rejecting a
                // non-component entry, sends the lookup on to the built-in controls by IdMso.
                IADXRibbonComponent ib = allRibbonControls[id] as IADXRibbonComponent;

                if (ib == null)
                {
                    try
                    {
                        // Context is read only on a miss, so custom controls never touch it. The
                        // inner finally releases it even if FindMsoControl throws.
                        ctx = control.Context;
                        ib = FindMsoControl(id, ctx, false);
                    }
                    finally
                    {
                        if (ctx != null)
                            Globals.ReleaseComObject(ctx);
                    }
                }

                if (ib != null)
                    return ib.KeyTip;
            }
			finally
			{
                // The host's IRibbonControl is released on every exit, including after a value has
                // been returned from inside the try, so nothing may use it once the method ends.
                if (control != null)
                    Globals.ReleaseComObject(control);
			}
            return string.Empty;
		}


        /// <summary>
        /// Callback for Label attribute
        /// </summary>
		public string getLabel_Callback(IRibbonControl control)
		{
            object ctx = null;

            try
            {
                // The label text shown by the host is taken from the component's Caption.
                string id = control.Id.Replace("_wrapped", string.Empty); // sometimes the host app screws up the IDs of the wrapped controls - clean that up
                IADXRibbonComponent ib = allRibbonControls[id] as IADXRibbonComponent;

                if (ib == null)
                {
                    try
                    {
                        ctx = control.Context;
                        ib = FindMsoControl(id, ctx, false);
                    }
                    finally
                    {
                        if (ctx != null)
                            Globals.ReleaseComObject(ctx);
                    }
                }

                // An unknown control gets an empty label instead of null.
                if (ib != null)
                    return ib.Caption;
            }
            finally
            {
                if (control != null)
                    Globals.ReleaseComObject(control);
            }

			return string.Empty;
		}

        /// <summary>
        /// Callback for Visible attribute
        /// </summary>
		public bool getVisible_Callback(IRibbonControl control)
		{
            object ctx = null;

			try
			{
                string id = control.Id.Replace("_wrapped", string.Empty); // sometimes the host app screws up the IDs of the wrapped controls - clean that up
                IADXRibbonComponent ib = allRibbonControls[id] as IADXRibbonComponent;

                if (ib == null)
                {
                    try
                    {
                        ctx = control.Context;
                        ib = FindMsoControl(id, ctx, false);
                    }
                    finally
                    {
                        if (ctx != null)
                            Globals.ReleaseComObject(ctx);
                    }
                }
				// Visibility comes straight from the component; nothing else is consulted.
				if (ib != null)
					return ib.Visible;
			}
			finally
			{
                if (control != null)
                    Globals.ReleaseComObject(control);
			}
			// The default is true, so a control with no component stays visible rather than
			// vanishing.
			return true;
		}

        /// <summary>
        /// Callback for Enabled attribute
        /// </summary>
		public bool getEnabled_Callback(IRibbonControl control)
		{
            object ctx = null;

			try
			{
                string id = control.Id.Replace("_wrapped", string.Empty); // sometimes the host app screws up the IDs of the wrapped controls - clean that up
                IADXRibbonComponent ib = allRibbonControls[id] as IADXRibbonComponent;

                if (ib == null)
                {
                    try
                    {
                        ctx = control.Context;
                        ib = FindMsoControl(id, ctx, false);
                    }
                    finally
                    {
                        if (ctx != null)
                            Globals.ReleaseComObject(ctx);
                    }
                }
				// A control with no component is reported as enabled.
				if (ib != null)
					return ib.Enabled;
			}
			finally
			{
                if (control != null)
                    Globals.ReleaseComObject(control);
			}
			return true;
		}

        /// <summary>
        /// Callback for getPressed attribute
        /// </summary>
		public bool getPressed_Callback(IRibbonControl control)
		{
            object ctx = null;

			try
			{
                string id = control.Id.Replace("_wrapped", string.Empty); // sometimes the host app screws up the IDs of the wrapped controls - clean that up
                IADXRibbonComponent ib = allRibbonControls[id] as IADXRibbonComponent;

                if (ib == null)
                {
                    try
                    {
                        ctx = control.Context;
                        ib = FindMsoControl(id, ctx, false);
                    }
                    finally
                    {
                        if (ctx != null)
                            Globals.ReleaseComObject(ctx);
                    }
                }
				// Pressed state is only meaningful for toggle-type components; for others the
				// property value is passed on unchanged.
				if (ib != null)
					return ib.Pressed;
			}
			finally
			{
                if (control != null)
                    Globals.ReleaseComObject(control);
			}
			// An unknown toggle appears unpressed.
			return false;
		}

        /// <summary>
        /// Callback for image and imageMso attribute, used for both
        /// </summary>
		public IPictureDisp getImage_Callback(IRibbonControl control)
		{
            object ctx = null;

			try
			{
                string id = control.Id.Replace("_wrapped", string.Empty); // sometimes the host app screws up the IDs of the wrapped controls - clean that up
                IADXRibbonComponent ib = allRibbonControls[id] as IADXRibbonComponent;

                if (ib == null)
                {
                    try
                    {
                        ctx = control.Context;
                        ib = FindMsoControl(id, ctx, false);
                    }
                    finally
                    {
                        if (ctx != null)
                            Globals.ReleaseComObject(ctx);
                    }
                }

				if (ib != null)
				{
                    // Image is an index into an ImageList, and any value below 0 means no picture,
                    // so the method returns null.
                    if (ib.Image > -1)
					{
						ImageList il = null ;
						// A component without its own ImageList uses the module-wide imageList. If
						// that is also null, there is no picture.
						if (ib.ImageList == null) 
							il = imageList;
						else
							il = ib.ImageList ;

						if (il == null) return null;

					    // The bounds are checked before indexing. With 4 images, Image values 0 to
					    // 3 load a picture, and 4 or more fall through to the final null.
					    if (il.Images.Count > 0 &&  ib.Image < il.Images.Count)
					    {
						    Bitmap bitmap = null ;
						    try
						    {
							    // The image is cloned so that MakeTransparent changes only the
							    // copy and not the bitmap kept in the list. An image that is not a
							    // Bitmap makes the as cast yield null, and null is returned.
							    bitmap = il.Images[ib.Image].Clone() as Bitmap; 
							    if (bitmap != null) 
							    {
								    // Color.Transparent serves as the value for no transparency
								    // key; any other colour is made transparent in the copy before
								    // conversion to IPictureDisp.
								    if (!(ib.ImageTransparentColor == Color.Transparent))
										bitmap.MakeTransparent(ib.ImageTransparentColor);
									return PictureConverter.ImageToPictureDisp(bitmap);													
							    }
						    }
						    finally
						    {
							    // The clone is disposed on every path, after ImageToPictureDisp
							    // has returned its result.
							    if (bitmap  != null) bitmap.Dispose();
						    }
					    }
					}
				}
			}
			finally
			{
                if (control != null)
                    Globals.ReleaseComObject(control);
			}
			return null;
		}

        /// <summary>
        /// Callback for screentip attribute
		/// </summary>
		public string getScreenTip_Callback(IRibbonControl control)
		{
            object ctx = null;

			try
			{
                // ScreenTip is the short tip text; an unknown control gets an empty one.
                string id = control.Id.Replace("_wrapped", string.Empty); // sometimes the host app screws up the IDs of the wrapped controls - clean that up
                IADXRibbonComponent ib = allRibbonControls[id] as IADXRibbonComponent;

                if (ib == null)
                {
                    try
                    {
                        ctx = control.Context;
                        ib = FindMsoControl(id, ctx, false);
                    }
                    finally
                    {
                        if (ctx != null)
                            Globals.ReleaseComObject(ctx);
                    }
                }

				if (ib != null)
					return ib.ScreenTip;
			}
			finally
			{
                if (control != null)
                    Globals.ReleaseComObject(control);
			}
			return string.Empty;
		}

        /// <summary>
        /// Callback for supertip attribute
		/// </summary>
		public string getSuperTip_Callback(IRibbonControl control)
		{
            object ctx = null;

			try
			{
                // SuperTip is the longer tip text shown below the screen tip; it falls back to
                // empty in the same way.
                string id = control.Id.Replace("_wrapped", string.Empty); // sometimes the host app screws up the IDs of the wrapped controls - clean that up
                IADXRibbonComponent ib = allRibbonControls[id] as IADXRibbonComponent;

                if (ib == null)
                {
                    try
                    {
                        ctx = control.Context;
                        ib = FindMsoControl(id, ctx, false);
                    }
                    finally
                    {
                        if (ctx != null)
                            Globals.ReleaseComObject(ctx);
                    }
                }

				if (ib != null)
					return ib.SuperTip;
			}
			finally
			{
                if (control != null)
                    Globals.ReleaseComObject(control);
			}
			return string.Empty;
		}

        /// <summary>
        /// Callback for onAction attribute
		/// </summary>
		public void onActionCommon_Callback(IRibbonControl control)
		{
            object ctx = null;

			try
			{
                string id = control.Id.Replace("_wrapped", string.Empty); // sometimes the host app screws up the IDs of the wrapped controls - clean that up
                IADXRibbonComponent ib = allRibbonControls[id] as IADXRibbonComponent;

                if (ib == null)
                {
                    try
                    {
                        ctx = control.Context;
                        ib = FindMsoControl(id, ctx, false);
                    }
                    finally
                    {
                        if (ctx != null)
                            Globals.ReleaseComObject(ctx);
                    }
                }

                // When no component is found the click is simply ignored: no event args are built
                // and nothing is raised.
                if (ib != null)
                {
                    // The event args carry the control, which the outer finally releases once
                    // DoAction returns, so a handler can use it only during the call.
                    OBDELIXRibbonOnActionEventArgs e = new OBDELIXRibbonOnActionEventArgs(control);
                    ib.DoAction(e);
                }
			}
			finally
			{
                if (control != null)
                    Globals.ReleaseComObject(control);
			}
		}

        /// <summary>
        /// Handles onAction for a repurposed built-in control. The host passes cancelDefault by
        /// reference and reads it back afterwards. When no component is found, cancelDefault is
        /// left exactly as the host passed it.
        /// </summary>
        public void onActionCommonRepurposed_Callback(IRibbonControl control, ref bool cancelDefault)
        {
            object ctx = null;

			try
			{
                string id = control.Id.Replace("_wrapped", string.Empty); // sometimes the host app screws up the IDs of the wrapped controls - clean that up
                IADXRibbonComponent ib = allRibbonControls[id] as IADXRibbonComponent;

                if (ib == null)
                {
                    try
                    {
                        ctx = control.Context;
                        // true limits the built-in match to OBDELIXRibbonCommand components.
                        ib = FindMsoControl(id, ctx, true);
                    }
                    finally
                    {
                        if (ctx != null)
                            Globals.ReleaseComObject(ctx);
                    }
                }

                if (ib != null)
                {
                    // The host's current cancelDefault is handed in so a handler can see and
                    // change it.
                    OBDELIXRibbonOnActionEventArgs e = new OBDELIXRibbonOnActionEventArgs(control, cancelDefault);
                    ib.DoAction(e);
                    // Copying CancelDefault back after DoAction is what lets a handler stop the
                    // built-in action. Without it, a change made by the handler would be lost.
                    cancelDefault = e.CancelDefault;
				}
			}
			finally
			{
                if (control != null)
                    Globals.ReleaseComObject(control);
			}
        }

        /// <summary>
        /// Handles onAction for a toggle and passes the new pressed state to the component. This
        /// signature offers no cancelDefault, so false fills that slot of the event args.
        /// </summary>
        public void onActionState_Callback(IRibbonControl control, bool pressed)
        {
            object ctx = null;

			try
			{
                string id = control.Id.Replace("_wrapped", string.Empty); // sometimes the host app screws up the IDs of the wrapped controls - clean that up
                IADXRibbonComponent ib = allRibbonControls[id] as IADXRibbonComponent;

                if (ib == null)
                {
                    try
                    {
                        ctx = control.Context;
                        ib = FindMsoControl(id, ctx, false);
                    }
                    finally
                    {
                        if (ctx != null)
                            Globals.ReleaseComObject(ctx);
                    }
                }

                if (ib != null)
                {
                    // The three-argument form is the same one the repurposed variant uses, with a
                    // fixed false in place of the host's cancelDefault.
                    OBDELIXRibbonOnActionEventArgs e = new OBDELIXRibbonOnActionEventArgs(control, pressed, false);
                    ib.DoAction(e);
                }
			}
			finally
			{
                if (control != null)
                    Globals.ReleaseComObject(control);
			}
        }

        /// <summary>
        /// Like onActionState_Callback, but for a repurposed toggle. The lookup accepts only
        /// command components, and the handler's CancelDefault is written back to the host.
        /// </summary>
        public void onActionStateRepurposed_Callback(IRibbonControl control, bool pressed, ref bool cancelDefault)
        {
            object ctx = null;

			try
			{
                string id = control.Id.Replace("_wrapped", string.Empty); // sometimes the host app screws up the IDs of the wrapped controls - clean that up
                IADXRibbonComponent ib = allRibbonControls[id] as IADXRibbonComponent;

                if (ib == null)
                {
                    try
                    {
                        ctx = control.Context;
                        ib = FindMsoControl(id, ctx, true);
                    }
                    finally
                    {
                        if (ctx != null)
                            Globals.ReleaseComObject(ctx);
                    }
                }

				if (ib != null)
				{
                    OBDELIXRibbonOnActionEventArgs e = new OBDELIXRibbonOnActionEventArgs(control, pressed, cancelDefault);
                    ib.DoAction(e);
                    // Written back only when a component was found; otherwise the host keeps its
                    // own value.
                    cancelDefault = e.CancelDefault;
				}
			}
			finally
			{
                if (control != null)
                    Globals.ReleaseComObject(control);
			}
        }
		
        /// <summary>
        /// Handles a selection in a list-style control, handing both the chosen item's ID and its
        /// index to DoAction.
        /// </summary>
        public void onActionSelected_Callback(IRibbonControl control, string selectedId, int selectedIndex)
        {
            object ctx = null;

			try
			{
                string id = control.Id.Replace("_wrapped", string.Empty); // sometimes the host app screws up the IDs of the wrapped controls - clean that up
                IADXRibbonComponent ib = allRibbonControls[id] as IADXRibbonComponent;

                if (ib == null)
                {
                    try
                    {
                        ctx = control.Context;
                        ib = FindMsoControl(id, ctx, false);
                    }
                    finally
                    {
                        if (ctx != null)
                            Globals.ReleaseComObject(ctx);
                    }
                }

                if (ib != null)
                {
                    OBDELIXRibbonOnActionEventArgs e = new OBDELIXRibbonOnActionEventArgs(control, selectedId, selectedIndex);
                    ib.DoAction(e);
                }
			}
			finally
			{
                if (control != null)
                    Globals.ReleaseComObject(control);
			}
        }

        /// <summary>
        /// Forwards text entered by the user through the same DoAction entry point as the click
        /// callbacks, using the event args constructor that takes a string.
        /// </summary>
        public void OnChange_Callback(IRibbonControl control, string text)
        {
            object ctx = null;

			try
			{
                string id = control.Id.Replace("_wrapped", string.Empty); // sometimes the host app screws up the IDs of the wrapped controls - clean that up
                IADXRibbonComponent ib = allRibbonControls[id] as IADXRibbonComponent;

                if (ib == null)
                {
                    try
                    {
                        ctx = control.Context;
                        ib = FindMsoControl(id, ctx, false);
                    }
                    finally
                    {
                        if (ctx != null)
                            Globals.ReleaseComObject(ctx);
                    }
                }

                if (ib != null)
                {
                    OBDELIXRibbonOnActionEventArgs e = new OBDELIXRibbonOnActionEventArgs(control, text);
                    ib.DoAction(e);
                }
			}
			finally
			{
                if (control != null)
                    Globals.ReleaseComObject(control);
			}
        }

        /// <summary>
        /// Reports whether the label is shown next to the control.
        /// </summary>
        public bool getShowLabel_Callback(IRibbonControl control)
        {
            object ctx = null;
            // res starts true so an unknown control keeps its label.
            bool res = true ;

            try
            {
                string id = control.Id.Replace("_wrapped", string.Empty); // sometimes the host app screws up the IDs of the wrapped controls - clean that up
                IADXRibbonComponent ib = allRibbonControls[id] as IADXRibbonComponent;

                if (ib == null)
                {
                    try
                    {
                        ctx = control.Context;
                        ib = FindMsoControl(id, ctx, false);
                    }
                    finally
                    {
                        if (ctx != null)
                            Globals.ReleaseComObject(ctx);
                    }
                }
				if (ib != null) res = ib.ShowCaption;
                // The return sits inside the try, so the finally still releases the control after
                // res is chosen.
                return res;
            }
            finally
            {
                if (control != null)
                    Globals.ReleaseComObject(control);
            }
        }

        /// <summary>
        /// Reports the control's size to the host.
        /// </summary>
        public OBDELIXRibbonXControlSize getSize_Callback(IRibbonControl control)
        {
            object ctx = null;
            // Regular is the size used when no component is found.
            OBDELIXRibbonXControlSize res = OBDELIXRibbonXControlSize.Regular;

            try
            {
                string id = control.Id.Replace("_wrapped", string.Empty); // sometimes the host app screws up the IDs of the wrapped controls - clean that up
                IADXRibbonComponent ib = allRibbonControls[id] as IADXRibbonComponent;

                if (ib == null)
                {
                    try
                    {
                        ctx = control.Context;
                        ib = FindMsoControl(id, ctx, false);
                    }
                    finally
                    {
                        if (ctx != null)
                            Globals.ReleaseComObject(ctx);
                    }
                }
                if (ib != null)
                    res = ib.Size;
            }
            finally
            {
                if (control != null)
                    Globals.ReleaseComObject(control);
            }

            return res;
        }

        public string getDescription_Callback(IRibbonControl control)
        {
            object ctx = null;
            // The description text starts empty and is replaced only when a component is found.
            string res = string.Empty ;

            try
            {
                string id = control.Id.Replace("_wrapped", string.Empty); // sometimes the host app screws up the IDs of the wrapped controls - clean that up
                IADXRibbonComponent ib = allRibbonControls[id] as IADXRibbonComponent;
 
                if (ib == null)
                {
                    try
                    {
                        ctx = control.Context;
                        ib = FindMsoControl(id, ctx, false);
                    }
                    finally
                    {
                        if (ctx != null)
                            Globals.ReleaseComObject(ctx);
                    }
                }

				if (ib != null) res = ib.Description;
            }
            finally
            {
                if (control != null)
                    Globals.ReleaseComObject(control);
            }
              
            return res;
        }

        public string getText_Callback(IRibbonControl control)
        {
            object ctx = null;
            // The text of an edit-type control starts empty, so an unknown control shows an empty
            // field.
            string res = string.Empty;
     
            try
            {
                string id = control.Id.Replace("_wrapped", string.Empty); // sometimes the host app screws up the IDs of the wrapped controls - clean that up
                IADXRibbonComponent ib = allRibbonControls[id] as IADXRibbonComponent;

                if (ib == null)
                {
                    try
                    {
                        ctx = control.Context;
                        ib = FindMsoControl(id, ctx, false);
                    }
                    finally
                    {
                        if (ctx != null)
                            Globals.ReleaseComObject(ctx);
                    }
                }

				if (ib != null) res = ib.Text;
            }
            finally
            {
                if (control != null)
                    Globals.ReleaseComObject(control);
            }

            return res;
        }

        /// <summary>
        /// Gives the number of items in a dynamic list.
        /// </summary>
        public int getItemCount_Callback(IRibbonControl control)
        {
            object ctx = null;

            try
            {
                string id = control.Id.Replace("_wrapped", string.Empty); // sometimes the host app screws up the IDs of the wrapped controls - clean that up
                IADXRibbonComponent ib = allRibbonControls[id] as IADXRibbonComponent;

                if (ib == null)
                {
                    try
                    {
                        ctx = control.Context;
                        ib = FindMsoControl(id, ctx, false);
                    }
                    finally
                    {
                        if (ctx != null)
                            Globals.ReleaseComObject(ctx);
                    }
                }

                if (ib != null)
                    return ib.Items.Count;
            }
            finally
            {
                if (control != null)
                    Globals.ReleaseComObject(control);
            }

			// 0 is returned for an unknown control, so the host gets an empty list.
			return 0;
        }

        /// <summary>
        /// Gives the ID of the item at index. The index is passed straight to Items as the host
        /// supplies it, and each item is reached through AsRibbon to read its ribbon properties.
        /// </summary>
        public string getItemID_Callback(IRibbonControl control, int index)
        {
            object ctx = null;

            try
            {
                string id = control.Id.Replace("_wrapped", string.Empty); // sometimes the host app screws up the IDs of the wrapped controls - clean that up
                IADXRibbonComponent ib = allRibbonControls[id] as IADXRibbonComponent;

                if (ib == null)
                {
                    try
                    {
                        ctx = control.Context;
                        ib = FindMsoControl(id, ctx, false);
                    }
                    finally
                    {
                        if (ctx != null)
                            Globals.ReleaseComObject(ctx);
                    }
                }
				if (ib != null) return  ib.Items[index].AsRibbon.Id;
            }
            finally
            {
                if (control != null)
                    Globals.ReleaseComObject(control);
            }

			return string.Empty ;
        }
       
        /// <summary>
        /// Follows the same steps as getImage_Callback but for the item at index. It uses the
        /// item's own ImageList or the module one, checks the bounds, clones the bitmap, applies
        /// transparency if set, and disposes the clone afterwards.
        /// </summary>
        public IPictureDisp getItemImage_Callback(IRibbonControl control, int index)
        {
            object ctx = null;

            try
            {
                string id = control.Id.Replace("_wrapped", string.Empty); // sometimes the host app screws up the IDs of the wrapped controls - clean that up
                IADXRibbonComponent ib = allRibbonControls[id] as IADXRibbonComponent;

                if (ib == null)
                {
                    try
                    {
                        ctx = control.Context;
                        ib = FindMsoControl(id, ctx, false);
                    }
                    finally
                    {
                        if (ctx != null)
                            Globals.ReleaseComObject(ctx);
                    }
                }

                if (ib != null)
                {
                    if (ib.Items[index].AsRibbon.Image > -1)
                    {
						ImageList il = null ;
						if (ib.Items[index].AsRibbon.ImageList == null) 
							il = imageList;
						else
							il = ib.Items[index].AsRibbon.ImageList ;

						if (il == null) return null;

                        // With a list of 2 images, an item Image of 0 or 1 loads a picture, while
                        // 2 fails the bound and the method returns null.
                        if (il.Images.Count > 0 && ib.Items[index].AsRibbon.Image < il.Images.Count)
                        {
                            Bitmap bitmap = null;
                            try
                            {
                                bitmap = il.Images[ib.Items[index].AsRibbon.Image].Clone() as Bitmap;
                                if (bitmap != null)
                                {
                                    if (!(ib.Items[index].AsRibbon.ImageTransparentColor == Color.Transparent))
                                        bitmap.MakeTransparent(ib.Items[index].AsRibbon.ImageTransparentColor);
                                    return PictureConverter.ImageToPictureDisp(bitmap);
                                }
                            }
                            finally
                            {
                                if (bitmap != null) bitmap.Dispose();
                            }
                        }
                    }
                }
            }
            finally
            {
                if (control != null)
                    Globals.ReleaseComObject(control);
            }
            return null;
        }

		/// <summary>
		/// Returns the item's ImageMso name, so an item can show a built-in host image instead of a
		/// picture from an ImageList.
		/// </summary>
		public string getItemImageMso_Callback(IRibbonControl control, int index)
		{
            object ctx = null;

            try
            {
                string id = control.Id.Replace("_wrapped", string.Empty); // sometimes the host app screws up the IDs of the wrapped controls - clean that up
                IADXRibbonComponent ib = allRibbonControls[id] as IADXRibbonComponent;

                if (ib == null)
                {
                    try
                    {
                        ctx = control.Context;
                        ib = FindMsoControl(id, ctx, false);
                    }
                    finally
                    {
                        if (ctx != null)
                            Globals.ReleaseComObject(ctx);
                    }
                }

                if (ib != null) return ib.Items[index].AsRibbon.ImageMso;
            }
            finally
            {
                if (control != null)
                    Globals.ReleaseComObject(control);
            }

			return string.Empty;
		}

		/// <summary>
		/// The item label, like the control label, comes from Caption.
		/// </summary>
		public string getItemLabel_Callback(IRibbonControl control, int index)
		{
            object ctx = null;

            try
            {
                string id = control.Id.Replace("_wrapped", string.Empty); // sometimes the host app screws up the IDs of the wrapped controls - clean that up
                IADXRibbonComponent ib = allRibbonControls[id] as IADXRibbonComponent;

                if (ib == null)
                {
                    try
                    {
                        ctx = control.Context;
                        ib = FindMsoControl(id, ctx, false);
                    }
                    finally
                    {
                        if (ctx != null)
                            Globals.ReleaseComObject(ctx);
                    }
                }

                if (ib != null) return ib.Items[index].AsRibbon.Caption;
            }
            finally
            {
                if (control != null)
                    Globals.ReleaseComObject(control);
            }

			return string.Empty;
		}

        /// <summary>
        /// Screen tip of a single list item, found by index in the same way as the other item
        /// getters.
        /// </summary>
        public string getItemScreenTip_Callback(IRibbonControl control, int index)
        {
            object ctx = null;

            try
            {
                string id = control.Id.Replace("_wrapped", string.Empty); // sometimes the host app screws up the IDs of the wrapped controls - clean that up
                IADXRibbonComponent ib = allRibbonControls[id] as IADXRibbonComponent;
 
                if (ib == null)
                {
                    try
                    {
                        ctx = control.Context;
                        ib = FindMsoControl(id, ctx, false);
                    }
                    finally
                    {
                        if (ctx != null)
                            Globals.ReleaseComObject(ctx);
                    }
                }

                if (ib != null) return ib.Items[index].AsRibbon.ScreenTip;
            }
            finally
            {
                if (control != null)
                    Globals.ReleaseComObject(control);
            }

			return string.Empty;
        }

		/// <summary>
		/// Super tip of a single list item, empty when the control has no component.
		/// </summary>
		public string getItemSuperTip_Callback(IRibbonControl control, int index)
		{
            object ctx = null;

            try
            {
                string id = control.Id.Replace("_wrapped", string.Empty); // sometimes the host app screws up the IDs of the wrapped controls - clean that up
                IADXRibbonComponent ib = allRibbonControls[id] as IADXRibbonComponent;

                if (ib == null)
                {
                    try
                    {
                        ctx = control.Context;
                        ib = FindMsoControl(id, ctx, false);
                    }
                    finally
                    {
                        if (ctx != null)
                            Globals.ReleaseComObject(ctx);
                    }
                }

                if (ib != null) return ib.Items[index].AsRibbon.SuperTip;

            }
            finally
            {
                if (control != null)
                    Globals.ReleaseComObject(control);
            }
			return string.Empty;
		}
        /// <summary>
        /// Gives the index of the selected item.
        /// </summary>
        public int getSelectedItemIndex_Callback(IRibbonControl control)
        {
            object ctx = null;

            try
            {
                string id = control.Id.Replace("_wrapped", string.Empty); // sometimes the host app screws up the IDs of the wrapped controls - clean that up
                IADXRibbonComponent ib = allRibbonControls[id] as IADXRibbonComponent;
                
                if (ib == null)
                {
                    try
                    {
                        ctx = control.Context;
                        ib = FindMsoControl(id, ctx, false);
                    }
                    finally
                    {
                        if (ctx != null)
                            Globals.ReleaseComObject(ctx);
                    }
                }
                
                if (ib != null)
                    return ib.SelectedItemIndex;
            }
            finally
            {
                if (control != null)
                    Globals.ReleaseComObject(control);
            }
            // -1 marks no selection for an unknown control.
            return -1;
        }

        /// <summary>
        /// Gives the selected item's ID, empty for an unknown control.
        /// </summary>
        public string getSelectedItemId_Callback(IRibbonControl control)
        {
            object ctx = null;

            try
            {
                string id = control.Id.Replace("_wrapped", string.Empty); // sometimes the host app screws up the IDs of the wrapped controls - clean that up
                IADXRibbonComponent ib = allRibbonControls[id] as IADXRibbonComponent;

                if (ib == null)
                {
                    try
                    {
                        ctx = control.Context;
                        ib = FindMsoControl(id, ctx, false);
                    }
                    finally
                    {
                        if (ctx != null)
                            Globals.ReleaseComObject(ctx);
                    }
                }

                if (ib != null)
                    return ib.SelectedItemId;

            }
            finally
            {
                if (control != null)
                    Globals.ReleaseComObject(control);
            }
            return string.Empty;
        }

        /// <summary>
        /// Gives the item height of a gallery-style control; -1 is returned when no component is
        /// found.
        /// </summary>
        public int getItemHeight_Callback(IRibbonControl control)
        {
            object ctx = null;

            try
            {
                string id = control.Id.Replace("_wrapped", string.Empty); // sometimes the host app screws up the IDs of the wrapped controls - clean that up
                IADXRibbonComponent ib = allRibbonControls[id] as IADXRibbonComponent;

                if (ib == null)
                {
                    try
                    {
                        ctx = control.Context;
                        ib = FindMsoControl(id, ctx, false);
                    }
                    finally
                    {
                        if (ctx != null)
                            Globals.ReleaseComObject(ctx);
                    }
                }
				if (ib != null)
					return ib.ItemHeight ;

            }
            finally
            {
                if (control != null)
                    Globals.ReleaseComObject(control);
            }
            return -1;
        }

        /// <summary>
        /// Gives the item width of a gallery-style control, with the same -1 fallback as the
        /// height.
        /// </summary>
        public int getItemWidth_Callback(IRibbonControl control)
        {
            object ctx = null;

            try
            {
                string id = control.Id.Replace("_wrapped", string.Empty); // sometimes the host app screws up the IDs of the wrapped controls - clean that up
                IADXRibbonComponent ib = allRibbonControls[id] as IADXRibbonComponent;

                if (ib == null)
                {
                    try
                    {
                        ctx = control.Context;
                        ib = FindMsoControl(id, ctx, false);
                    }
                    finally
                    {
                        if (ctx != null)
                            Globals.ReleaseComObject(ctx);
                    }
                }

				if (ib != null)
					return ib.ItemWidth ;

            }
            finally
            {
                if (control != null)
                    Globals.ReleaseComObject(control);
            }
            return -1;
        }

        /// <summary>
        /// Builds a dynamic menu's XML on demand. DoCreateMenu fills XmlContent on the event args,
        /// and that string is returned to the host. An unknown control gets an empty string.
        /// </summary>
        public string getContent_Callback(IRibbonControl control)
        {
            object ctx = null;
            string res = string.Empty;

            try
            {
                string id = control.Id.Replace("_wrapped", string.Empty); // sometimes the host app screws up the IDs of the wrapped controls - clean that up
                IADXRibbonComponent ib = allRibbonControls[id] as IADXRibbonComponent;

                if (ib == null)
                {
                    try
                    {
                        ctx = control.Context;
                        ib = FindMsoControl(id, ctx, false);
                    }
                    finally
                    {
                        if (ctx != null)
                            Globals.ReleaseComObject(ctx);
                    }
                }
               if (ib != null) 
                {
                    OBDELIXRibbonOnCreateMenuEventArgs e = new OBDELIXRibbonOnCreateMenuEventArgs(control, true);
                    ib.DoCreateMenu(e);
                    // Whatever the handler left in XmlContent is passed back unchanged; nothing
                    // here checks its content.
                    res = e.XmlContent;
                }
            }
            finally
            {
                if (control != null)
                    Globals.ReleaseComObject(control);
            }

            return res;
        }
        /// <summary>
        /// Gives the title text; empty when no component is found.
        /// </summary>
        public string getTitle_Callback(IRibbonControl control)
        {
            object ctx = null;
            string res = string.Empty;

            try
            {
                string id = control.Id.Replace("_wrapped", string.Empty); // sometimes the host app screws up the IDs of the wrapped controls - clean that up
                IADXRibbonComponent ib = allRibbonControls[id] as IADXRibbonComponent;

                if (ib == null)
                {
                    try
                    {
                        ctx = control.Context;
                        ib = FindMsoControl(id, ctx, false);
                    }
                    finally
                    {
                        if (ctx != null)
                            Globals.ReleaseComObject(ctx);
                    }
                }
				if (ib != null) res = ib.Title;
            }
            finally
            {
                if (control != null)
                    Globals.ReleaseComObject(control);
            }
            return res;
        }

        /// <summary>
        /// Hidden from the designer's property grid by Browsable(false). It only reads and writes
        /// the insureCommandBarsSaved field, and no callback in this class consults it.
        /// </summary>
        [BrowsableAttribute(false)]
        [DescriptionAttribute("")]
        public bool InsureCommandBarsSaved
        {
            get
            {
                return insureCommandBarsSaved;
            }
            set
            {
                insureCommandBarsSaved = value;
            }
        }

#endregion
#region Connection points

		/// <summary>
		/// Returns the connection point registered for an interface GUID, or null when none exists
		/// or the stored item is not a ConnectionPoint.
		/// </summary>
		internal ConnectionPoint FindSink(Guid id)
		{
			return connPoints.FindItem(id) as ConnectionPoint;
		}
		
        /// <summary>
        /// Registers at most one connection point per GUID. A second call with the same id is
        /// ignored and the first factory is kept.
        /// </summary>
        internal void CreateConnectionPoint(Guid id, ConnectionFactory fct)
		{
            if (FindSink(id) == null)
                connPoints.Add(new ConnectionPoint(this, id, fct), id);
		}
		
        void UCOMIConnectionPointContainer.FindConnectionPoint(
				ref Guid sinkID,
				out UCOMIConnectionPoint cp)
		{
			// cp is null when no point exists for sinkID; this method reports no other failure.
			cp = FindSink(sinkID);
		}

		void UCOMIConnectionPointContainer.EnumConnectionPoints(out System.Runtime.InteropServices.UCOMIEnumConnectionPoints cps)
		{
            // The module itself serves as the enumerator, so its position is wherever the last
            // Next, Skip or Reset left currentConnection.
            cps = this;
		}

        void UCOMIEnumConnectionPoints.Clone(out UCOMIEnumConnectionPoints cps)
        {
            // A clone is the same object, so advancing one advances all of them.
            cps = this;
        }

        /// <summary>
        /// Copies up to celt connection points into rgelt, starting at slot 0. For example, with 3
        /// points after Reset, Next(2) fills slots 0 and 1 and returns 0. A second Next(2) fills
        /// one slot, sets pceltFetched to 1 and returns 1.
        /// </summary>
        int UCOMIEnumConnectionPoints.Next(int celt, UCOMIConnectionPoint[] rgelt, out int pceltFetched)
        {
            pceltFetched = 0;
            for (int i = 0; i < celt; i++)
            {
                // Stops as soon as the next index would reach Count, returning 1 (S_FALSE) while
                // pceltFetched holds the number already written.
                if (currentConnection + 1 >= connPoints.Count)
                    return 1;
                pceltFetched++;
                currentConnection++;
                // The cursor moves forward before each copy, so it always points at the last entry
                // handed out; rgelt needs room for celt entries.
                rgelt.SetValue(connPoints[currentConnection], pceltFetched - 1);
            }

            // 0 (S_OK) means all celt entries were delivered.
            return 0;
        }

        int UCOMIEnumConnectionPoints.Reset()
        {
            // -1 puts the cursor before index 0, so the following Next starts with connPoints[0].
            currentConnection = -1;
            return 0;
        }

        /// <summary>
        /// Moves the cursor forward by i. With 3 points after Reset, Skip(2) takes
        /// currentConnection from -1 to 1, so the following Next returns connPoints[2].
        /// </summary>
        int UCOMIEnumConnectionPoints.Skip(int i)
        {
            // The move happens only when currentConnection + i is at most Count; otherwise the
            // cursor stays put and 1 is returned.
            if (currentConnection + i <= connPoints.Count)
            {
                currentConnection += i;
                return 0;
            }
            else
                return 1;
        }

#endregion		
		
	}
}
