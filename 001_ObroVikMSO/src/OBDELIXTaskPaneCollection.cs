/*
 * Holds the add-in module's task panes, with tools for showing an item-type flag set at design
 * time. The collection keeps each pane's back-reference current: inserting a pane points it at the
 * collection, and Remove clears that first. Clear and RemoveAt dispose panes rather than unlisting
 * them, so they rely on each pane's Dispose taking the pane out of the list. A type converter
 * turns the flag set into semicolon-separated names and back again. A drop-down editor shows the
 * same flags as a checked list. A bare user control with a fixed Guid is defined at the end.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using System.Drawing.Design;

using Microsoft.Win32;

namespace ObroVik.MSO {
	#region OBDELIXTaskPaneCollection
	/// <summary>
	/// The collection of task panes.
	/// </summary>
	[ComVisible(false), Serializable]
	[EditorAttribute(typeof(OBDELIXTaskPaneCollectionEditor), typeof(UITypeEditor)), TypeConverter(typeof(OBDELIXTaskPaneCollectionConverter))]
	public class OBDELIXTaskPaneCollection: CollectionBase, IDisposable {
		/// <summary>
		/// Makes Dispose clear the panes only once, even when both an explicit call and the
		/// finalizer reach it.
		/// </summary>
		private bool disposed=false;
		private OBDELIXAddinModule owner = null;	
		/// <summary>
		/// Task pane collection constructor
		/// </summary>
		/// <param name="owner">An OBDELIXAddinModule. Every instance of the OBDELIX Add-in Module contains task panes.</param>
		public OBDELIXTaskPaneCollection(OBDELIXAddinModule owner) {
			// The owner is fixed at construction and exposed read-only through Owner.
			this.owner = owner;
		}
		/// <summary>
		/// Finalization runs the same path as an explicit Dispose, so any panes still listed get
		/// disposed through Clear.
		/// </summary>
		~OBDELIXTaskPaneCollection() {
			this.Dispose();
		}
		/// <summary>
		/// The first call clears the collection. Any later call only repeats SuppressFinalize.
		/// </summary>
		public void Dispose() {			
			if (!disposed) {
				disposed = true;
				this.Clear();
			}
			GC.SuppressFinalize(this);
		}
		/// <summary> 
		/// Returns an OBDELIXAddinModule
		/// </summary>
		public OBDELIXAddinModule Owner {
			get { return owner; }
		}
		/// <summary> 
		/// Returns the specified OBDELIXTaskPane in the OBDELIXTaskPaneCollection.
		/// </summary>
		/// <param name="index">The index of the task pane in the OBDELIXTaskPaneCollection to return.</param>
		/// <returns>An OBDELIXTaskPane object</returns>
		public OBDELIXTaskPane this[int index] {
			// Reads straight from the underlying list and casts, so an index outside 0..Count-1
			// throws instead of returning null.
			get {return (OBDELIXTaskPane)this.List[index];}
		}
		/// <summary>
		/// Adds an OBDELIXTaskPane object to the OBDELIXTaskPaneCollection.
		/// </summary>
		/// <param name="pane">An OBDELIXTaskPane object to add</param>
		/// <returns>An OBDELIXTaskPane</returns>
		public OBDELIXTaskPane Add(OBDELIXTaskPane pane) {
			// A pane already present is returned without a second insert, so the collection never
			// holds duplicates through Add.
			if(this.List.Contains(pane)) {
				return pane;
			}
			// Adding through List fires OnInsertComplete, and that is where the pane gets its
			// back-reference to this collection.
			if(this.List.Add(pane)>=0) {
				return pane;
			}
			return null;
		}
		/// <summary>
		/// Clears the contents of the task pane collection.
		/// </summary>
		public void Clear() {			
			// This loop ends only when disposing the first pane takes it out of the list. Clear
			// therefore depends on OBDELIXTaskPane.Dispose removing itself, and the loop would not end
			// if it left the pane in place.
			while (this.List.Count>0) {
				this[0].Dispose();
			}			
		}
		/// <summary>
		/// Removes the OBDELIXTaskPane from the OBDELIXTaskPaneCollection at the specified index.
		/// </summary>
		/// <param name="index">The index of the task pane to remove from the collection.</param>
		public void RemoveAt(int index) {
			// Unlike Remove, this disposes the pane. It depends on the pane's Dispose taking
			// itself out of the list, as Clear also does.
			this[index].Dispose();
		}
		/// <summary>
		/// Returns the index of the specified instance of the OBDELIX task pane in the collection
		/// </summary>
		/// <param name="pane">An OBDELIXTaskPane object to return the index of</param>
		/// <returns>The index of the task pane in the collection if found; otherwise, -1.</returns>
		public int IndexOf(OBDELIXTaskPane pane) {
			// Gives the zero-based position, or -1 when the pane is not in the list.
			return this.List.IndexOf(pane);
		}
		/// <summary>
		/// Determines whether an OBDELIX task pane is in the task panes collection.
		/// </summary>
		/// <param name="pane">The object to locate in the collection.</param>
		/// <returns>true if the object is found in the collection; otherwise, false.</returns>
		public bool Contains(object pane) {
			// Takes any object, so a value of another type simply returns false.
			return this.List.Contains(pane);	
		}
		/// <summary>
		/// Removes the first occurrence of an OBDELIXTaskPane from the OBDELIXTaskPaneCollection.
		/// </summary>
		/// <param name="pane">Specifies the task pane to remove from the OBDELIXTaskPaneCollection.</param>
		public void Remove(OBDELIXTaskPane pane) {
			// A pane that is not in the list is ignored. A pane that is listed has its
			// back-reference cleared before removal and is not disposed.
			if(this.List.IndexOf(pane)!=-1) {
				pane.SetCollection(null);
				this.List.Remove(pane);
			}
		}
		/// <summary>
		/// Runs after every insertion made through List, including Add. Values that are not
		/// OBDELIXTaskPane are inserted but get no back-reference.
		/// </summary>
		protected override void OnInsertComplete(int index, Object value) {
			base.OnInsertComplete(index, value);
			OBDELIXTaskPane pane = value as OBDELIXTaskPane;
			if (pane != null) {
				pane.SetCollection(this);
			}
		}
	}
	#endregion
	#region OBDELIXOlRibbonItemTypesConvertor
	/// <summary>
	/// Converts an OBDELIXOlRibbonItemTypes flag set to and from a semicolon-separated list of
	/// item-type names.
	/// </summary>
	internal class OBDELIXOlRibbonItemTypesConvertor: TypeConverter {
		private const char separator = ';';
		/// <summary>
		/// Claims every destination type. Anything other than string goes to the base converter in
		/// ConvertTo.
		/// </summary>
		public override bool CanConvertTo(ITypeDescriptorContext context, Type sourceType) {
			return true;
		}

		public override object ConvertTo(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, Type destinationType) {
			if (destinationType == typeof(String)) {				
				// The text is built from the value argument, so no descriptor context is needed.
				long olRibbonItemTypes = Convert.ToInt64(value);
				// Each flag that is fully set adds its name and a separator, always in this fixed
				// order. For example, MailRead plus Task gives "MailRead;Task;" before the
				// trailing separator is removed.
				string sRes = ((olRibbonItemTypes & (long)OBDELIXOlRibbonItemTypes.olrMailRead) == (long)OBDELIXOlRibbonItemTypes.olrMailRead ? "MailRead;" : "");
				sRes += ((olRibbonItemTypes & (long)OBDELIXOlRibbonItemTypes.olrMailCompose) == (long)OBDELIXOlRibbonItemTypes.olrMailCompose ? "MailCompose;" : "");
				sRes += ((olRibbonItemTypes & (long)OBDELIXOlRibbonItemTypes.olrMeetingRequestRead) == (long)OBDELIXOlRibbonItemTypes.olrMeetingRequestRead ? "MeetingRequestRead;" : "");
				sRes += ((olRibbonItemTypes & (long)OBDELIXOlRibbonItemTypes.olrMeetingRequestSend) == (long)OBDELIXOlRibbonItemTypes.olrMeetingRequestSend ? "MeetingRequestSend;" : "");
				sRes += ((olRibbonItemTypes & (long)OBDELIXOlRibbonItemTypes.olrAppointment) == (long)OBDELIXOlRibbonItemTypes.olrAppointment ? "Appointment;" : "");
				sRes += ((olRibbonItemTypes & (long)OBDELIXOlRibbonItemTypes.olrContact) == (long)OBDELIXOlRibbonItemTypes.olrContact ? "Contact;" : "");
				sRes += ((olRibbonItemTypes & (long)OBDELIXOlRibbonItemTypes.olrJournal) == (long)OBDELIXOlRibbonItemTypes.olrJournal ? "Journal;" : "");
				sRes += ((olRibbonItemTypes & (long)OBDELIXOlRibbonItemTypes.olrTask) == (long)OBDELIXOlRibbonItemTypes.olrTask ? "Task;" : "");
				sRes += ((olRibbonItemTypes & (long)OBDELIXOlRibbonItemTypes.olrDistributionList) == (long)OBDELIXOlRibbonItemTypes.olrDistributionList ? "DistributionList;" : "");
				sRes += ((olRibbonItemTypes & (long)OBDELIXOlRibbonItemTypes.olrReport) == (long)OBDELIXOlRibbonItemTypes.olrReport ? "Report;" : "");
				sRes += ((olRibbonItemTypes & (long)OBDELIXOlRibbonItemTypes.olrResend) == (long)OBDELIXOlRibbonItemTypes.olrResend ? "Resend;" : "");
				sRes += ((olRibbonItemTypes & (long)OBDELIXOlRibbonItemTypes.olrResponseRead) == (long)OBDELIXOlRibbonItemTypes.olrResponseRead ? "ResponseRead;" : "");
				sRes += ((olRibbonItemTypes & (long)OBDELIXOlRibbonItemTypes.olrResponseCompose) == (long)OBDELIXOlRibbonItemTypes.olrResponseCompose ? "ResponseCompose;" : "");
				sRes += ((olRibbonItemTypes & (long)OBDELIXOlRibbonItemTypes.olrResponseCounterPropose) == (long)OBDELIXOlRibbonItemTypes.olrResponseCounterPropose ? "ResponseCounterPropose;" : "");
				sRes += ((olRibbonItemTypes & (long)OBDELIXOlRibbonItemTypes.olrRSS) == (long)OBDELIXOlRibbonItemTypes.olrRSS ? "RSS;" : "");
				sRes += ((olRibbonItemTypes & (long)OBDELIXOlRibbonItemTypes.olrPostRead) == (long)OBDELIXOlRibbonItemTypes.olrPostRead ? "PostRead;" : "");
				sRes += ((olRibbonItemTypes & (long)OBDELIXOlRibbonItemTypes.olrPostCompose) == (long)OBDELIXOlRibbonItemTypes.olrPostCompose ? "PostCompose;" : "");
				sRes += ((olRibbonItemTypes & (long)OBDELIXOlRibbonItemTypes.olrSharingRead) == (long)OBDELIXOlRibbonItemTypes.olrSharingRead ? "SharingRead;" : "");
				sRes += ((olRibbonItemTypes & (long)OBDELIXOlRibbonItemTypes.olrSharingCompose) == (long)OBDELIXOlRibbonItemTypes.olrSharingCompose ? "SharingCompose;" : "");

				// Every appended name ends in the separator, so a non-empty result loses its final
				// ';'. When no tested flag matched, the text becomes "Unknown".
				if (sRes.Length > 0) {
					if (sRes[sRes.Length - 1] == separator)
						sRes = sRes.Remove(sRes.Length - 1, 1);
				}
				else
					sRes = "Unknown";
				return sRes;
			}
			return base.ConvertTo(context, culture, value, destinationType);
		}

		/// <summary>
		/// Claims every source type, but ConvertFrom handles only strings itself and passes
		/// everything else to the base.
		/// </summary>
		public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType) {
			return true;
		}

		public override object ConvertFrom(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, Object value) {
			// Starts from olrUnknown, splits on ';', trims each piece and ORs in the flag whose
			// name it matches. A piece that matches no name, such as "Unknown" or an empty piece,
			// adds nothing.
			if (value is String) {
				OBDELIXOlRibbonItemTypes olRibbonItemTypes = OBDELIXOlRibbonItemTypes.olrUnknown;
				string s = (string)value;
				string[] a = s.Split(separator);
				if (a.Length > 0) {
					for (int i = 0; i < a.Length; i++) {
						// Pieces are compared through Globals.CompareOBDELIXStrings against the
						// upper-case names. Order in the text does not matter, and a repeated name
						// sets the same bit again.
						if (Globals.CompareOBDELIXStrings(a[i].Trim(),"MAILREAD")) { olRibbonItemTypes = olRibbonItemTypes | OBDELIXOlRibbonItemTypes.olrMailRead; }
						else if (Globals.CompareOBDELIXStrings(a[i].Trim(),"MAILCOMPOSE")) { olRibbonItemTypes = olRibbonItemTypes | OBDELIXOlRibbonItemTypes.olrMailCompose; }
						else if (Globals.CompareOBDELIXStrings(a[i].Trim(),"MEETINGREQUESTREAD")) { olRibbonItemTypes = olRibbonItemTypes | OBDELIXOlRibbonItemTypes.olrMeetingRequestRead; }
						else if (Globals.CompareOBDELIXStrings(a[i].Trim(),"MEETINGREQUESTSEND")) { olRibbonItemTypes = olRibbonItemTypes | OBDELIXOlRibbonItemTypes.olrMeetingRequestSend; }
						else if (Globals.CompareOBDELIXStrings(a[i].Trim(),"APPOINTMENT")) { olRibbonItemTypes = olRibbonItemTypes | OBDELIXOlRibbonItemTypes.olrAppointment; }
						else if (Globals.CompareOBDELIXStrings(a[i].Trim(),"CONTACT")) { olRibbonItemTypes = olRibbonItemTypes | OBDELIXOlRibbonItemTypes.olrContact; }
						else if (Globals.CompareOBDELIXStrings(a[i].Trim(),"JOURNAL")) { olRibbonItemTypes = olRibbonItemTypes | OBDELIXOlRibbonItemTypes.olrJournal; }
						else if (Globals.CompareOBDELIXStrings(a[i].Trim(),"TASK")) { olRibbonItemTypes = olRibbonItemTypes | OBDELIXOlRibbonItemTypes.olrTask; }
						else if (Globals.CompareOBDELIXStrings(a[i].Trim(),"DISTRIBUTIONLIST")) { olRibbonItemTypes = olRibbonItemTypes | OBDELIXOlRibbonItemTypes.olrDistributionList ; }
						else if (Globals.CompareOBDELIXStrings(a[i].Trim(),"REPORT")) { olRibbonItemTypes = olRibbonItemTypes | OBDELIXOlRibbonItemTypes.olrReport; }
						else if (Globals.CompareOBDELIXStrings(a[i].Trim(),"RESEND")) { olRibbonItemTypes = olRibbonItemTypes | OBDELIXOlRibbonItemTypes.olrResend; }
						else if (Globals.CompareOBDELIXStrings(a[i].Trim(),"RESPONSEREAD")) { olRibbonItemTypes = olRibbonItemTypes | OBDELIXOlRibbonItemTypes.olrResponseRead; }
						else if (Globals.CompareOBDELIXStrings(a[i].Trim(),"RESPONSECOMPOSE")) { olRibbonItemTypes = olRibbonItemTypes | OBDELIXOlRibbonItemTypes.olrResponseCompose; }
						else if (Globals.CompareOBDELIXStrings(a[i].Trim(),"RESPONSECOUNTERPROPOSE")) { olRibbonItemTypes = olRibbonItemTypes | OBDELIXOlRibbonItemTypes.olrResponseCounterPropose; }
						else if (Globals.CompareOBDELIXStrings(a[i].Trim(),"RSS")) { olRibbonItemTypes = olRibbonItemTypes | OBDELIXOlRibbonItemTypes.olrRSS; }
						else if (Globals.CompareOBDELIXStrings(a[i].Trim(),"POSTREAD")) { olRibbonItemTypes = olRibbonItemTypes | OBDELIXOlRibbonItemTypes.olrPostRead; }
						else if (Globals.CompareOBDELIXStrings(a[i].Trim(),"POSTCOMPOSE")) { olRibbonItemTypes = olRibbonItemTypes | OBDELIXOlRibbonItemTypes.olrPostCompose; }
						else if (Globals.CompareOBDELIXStrings(a[i].Trim(),"SHARINGREAD")) { olRibbonItemTypes = olRibbonItemTypes | OBDELIXOlRibbonItemTypes.olrSharingRead; }
						else if (Globals.CompareOBDELIXStrings(a[i].Trim(),"SHARINGCOMPOSE")) { olRibbonItemTypes = olRibbonItemTypes | OBDELIXOlRibbonItemTypes.olrSharingCompose; }
					}
				}
				// For example, "MailRead; Task" splits into "MailRead" and " Task", and after
				// trimming it yields the MailRead and Task flags.
				return olRibbonItemTypes;
			}
			return base.ConvertFrom(context, culture, value);
		}

	}
	#endregion
	#region OBDELIXOlRibbonItemTypesEditor
	/// <summary>
	/// Drop-down editor that shows the flag set as a checked list, one row per item type.
	/// </summary>
	internal class OBDELIXOlRibbonItemTypesEditor : System.Drawing.Design.UITypeEditor {
		/// <summary>
		/// Filled in on each EditValue call from the provider passed in.
		/// </summary>
		private System.Windows.Forms.Design.IWindowsFormsEditorService edSvc = null;
		private CheckedListBox listBox = null;

		public OBDELIXOlRibbonItemTypesEditor(): base() {
			// One list box is built per editor instance and reused on every edit. The order of the
			// rows must match the fixed indexes 0 to 18 that EditValue reads and writes.
			listBox = new CheckedListBox();
			listBox.BorderStyle = BorderStyle.None;
			listBox.BeginUpdate();
			listBox.Items.Add("MailRead");
			listBox.Items.Add("MailCompose");
			listBox.Items.Add("MeetingRequestRead");
			listBox.Items.Add("MeetingRequestSend");
			listBox.Items.Add("Appointment");
			listBox.Items.Add("Contact");
			listBox.Items.Add("Journal");
			listBox.Items.Add("Task");
			listBox.Items.Add("DistributionList");
			listBox.Items.Add("Report");
			listBox.Items.Add("Resend");
			listBox.Items.Add("ResponseRead");
			listBox.Items.Add("ResponseCompose");
			listBox.Items.Add("ResponseCounterPropose");
			listBox.Items.Add("RSS");
			listBox.Items.Add("PostRead");
			listBox.Items.Add("PostCompose");
			listBox.Items.Add("SharingRead");
			listBox.Items.Add("SharingCompose");
			listBox.EndUpdate();
			listBox.Height = 320;
			listBox.Width = 170;
		}
		/// <summary>
		/// Sets each row's check from the matching flag, opens the list as a drop-down, then
		/// rebuilds the value from the checks. Without a context, an instance or a provider, the
		/// value comes back unchanged.
		/// </summary>
		public override object EditValue(System.ComponentModel.ITypeDescriptorContext context, IServiceProvider provider, object value) {
			
			if (context != null && context.Instance != null && provider != null) {
				try {
					edSvc = (System.Windows.Forms.Design.IWindowsFormsEditorService)
						provider.GetService(typeof(System.Windows.Forms.Design.IWindowsFormsEditorService));
					if (edSvc != null) {
						// The cast expects an OBDELIXOlRibbonItemTypes value. A value of another
						// type throws here, ends up in the catch below, and leaves the original
						// value in place.
						OBDELIXOlRibbonItemTypes val = (OBDELIXOlRibbonItemTypes)value;
						listBox.SetItemCheckState(0, (val & OBDELIXOlRibbonItemTypes.olrMailRead) == OBDELIXOlRibbonItemTypes.olrMailRead
							? CheckState.Checked : CheckState.Unchecked);
						listBox.SetItemCheckState(1, (val & OBDELIXOlRibbonItemTypes.olrMailCompose) == OBDELIXOlRibbonItemTypes.olrMailCompose
							? CheckState.Checked : CheckState.Unchecked);
						listBox.SetItemCheckState(2, (val & OBDELIXOlRibbonItemTypes.olrMeetingRequestRead) == OBDELIXOlRibbonItemTypes.olrMeetingRequestRead
							? CheckState.Checked : CheckState.Unchecked);
						listBox.SetItemCheckState(3, (val & OBDELIXOlRibbonItemTypes.olrMeetingRequestSend) == OBDELIXOlRibbonItemTypes.olrMeetingRequestSend
							? CheckState.Checked : CheckState.Unchecked);
						listBox.SetItemCheckState(4, (val & OBDELIXOlRibbonItemTypes.olrAppointment) == OBDELIXOlRibbonItemTypes.olrAppointment
							? CheckState.Checked : CheckState.Unchecked);
						listBox.SetItemCheckState(5, (val & OBDELIXOlRibbonItemTypes.olrContact) == OBDELIXOlRibbonItemTypes.olrContact
							? CheckState.Checked : CheckState.Unchecked);
						listBox.SetItemCheckState(6, (val & OBDELIXOlRibbonItemTypes.olrJournal) == OBDELIXOlRibbonItemTypes.olrJournal
							? CheckState.Checked : CheckState.Unchecked);
						listBox.SetItemCheckState(7, (val & OBDELIXOlRibbonItemTypes.olrTask) == OBDELIXOlRibbonItemTypes.olrTask
							? CheckState.Checked : CheckState.Unchecked);
						listBox.SetItemCheckState(8, (val & OBDELIXOlRibbonItemTypes.olrDistributionList) == OBDELIXOlRibbonItemTypes.olrDistributionList
							? CheckState.Checked : CheckState.Unchecked);
						listBox.SetItemCheckState(9, (val & OBDELIXOlRibbonItemTypes.olrReport) == OBDELIXOlRibbonItemTypes.olrReport
							? CheckState.Checked : CheckState.Unchecked);
						listBox.SetItemCheckState(10, (val & OBDELIXOlRibbonItemTypes.olrResend) == OBDELIXOlRibbonItemTypes.olrResend
							? CheckState.Checked : CheckState.Unchecked);
						listBox.SetItemCheckState(11, (val & OBDELIXOlRibbonItemTypes.olrResponseRead) == OBDELIXOlRibbonItemTypes.olrResponseRead
							? CheckState.Checked : CheckState.Unchecked);
						listBox.SetItemCheckState(12, (val & OBDELIXOlRibbonItemTypes.olrResponseCompose) == OBDELIXOlRibbonItemTypes.olrResponseCompose
							? CheckState.Checked : CheckState.Unchecked);
						listBox.SetItemCheckState(13, (val & OBDELIXOlRibbonItemTypes.olrResponseCounterPropose) == OBDELIXOlRibbonItemTypes.olrResponseCounterPropose
							? CheckState.Checked : CheckState.Unchecked);
						listBox.SetItemCheckState(14, (val & OBDELIXOlRibbonItemTypes.olrRSS) == OBDELIXOlRibbonItemTypes.olrRSS
							? CheckState.Checked : CheckState.Unchecked);
						listBox.SetItemCheckState(15, (val & OBDELIXOlRibbonItemTypes.olrPostRead) == OBDELIXOlRibbonItemTypes.olrPostRead
							? CheckState.Checked : CheckState.Unchecked);
						listBox.SetItemCheckState(16, (val & OBDELIXOlRibbonItemTypes.olrPostCompose) == OBDELIXOlRibbonItemTypes.olrPostCompose
							? CheckState.Checked : CheckState.Unchecked);
						listBox.SetItemCheckState(17, (val & OBDELIXOlRibbonItemTypes.olrSharingRead) == OBDELIXOlRibbonItemTypes.olrSharingRead
							? CheckState.Checked : CheckState.Unchecked);
						listBox.SetItemCheckState(18, (val & OBDELIXOlRibbonItemTypes.olrSharingCompose) == OBDELIXOlRibbonItemTypes.olrSharingCompose
							? CheckState.Checked : CheckState.Unchecked);
						// Opens the list below the property grid row. The checks are read back
						// only after this call returns.
						edSvc.DropDownControl(listBox);
						// Starts from olrUnknown rather than the old value, so unchecked rows
						// clear their flags and the result holds only what is checked.
						val = OBDELIXOlRibbonItemTypes.olrUnknown;
						if (listBox.GetItemCheckState(0) == CheckState.Checked)
							val = val | OBDELIXOlRibbonItemTypes.olrMailRead;
						if (listBox.GetItemCheckState(1) == CheckState.Checked)
							val = val | OBDELIXOlRibbonItemTypes.olrMailCompose;
						if (listBox.GetItemCheckState(2) == CheckState.Checked)
							val = val | OBDELIXOlRibbonItemTypes.olrMeetingRequestRead;
						if (listBox.GetItemCheckState(3) == CheckState.Checked)
							val = val | OBDELIXOlRibbonItemTypes.olrMeetingRequestSend;
						if (listBox.GetItemCheckState(4) == CheckState.Checked)
							val = val | OBDELIXOlRibbonItemTypes.olrAppointment;
						if (listBox.GetItemCheckState(5) == CheckState.Checked)
							val = val | OBDELIXOlRibbonItemTypes.olrContact;
						if (listBox.GetItemCheckState(6) == CheckState.Checked)
							val = val | OBDELIXOlRibbonItemTypes.olrJournal;
						if (listBox.GetItemCheckState(7) == CheckState.Checked)
							val = val | OBDELIXOlRibbonItemTypes.olrTask;
						if (listBox.GetItemCheckState(8) == CheckState.Checked)
							val = val | OBDELIXOlRibbonItemTypes.olrDistributionList;
						if (listBox.GetItemCheckState(9) == CheckState.Checked)
							val = val | OBDELIXOlRibbonItemTypes.olrReport;
						if (listBox.GetItemCheckState(10) == CheckState.Checked)
							val = val | OBDELIXOlRibbonItemTypes.olrResend;
						if (listBox.GetItemCheckState(11) == CheckState.Checked)
							val = val | OBDELIXOlRibbonItemTypes.olrResponseRead;
						if (listBox.GetItemCheckState(12) == CheckState.Checked)
							val = val | OBDELIXOlRibbonItemTypes.olrResponseCompose;
						if (listBox.GetItemCheckState(13) == CheckState.Checked)
							val = val | OBDELIXOlRibbonItemTypes.olrResponseCounterPropose;
						if (listBox.GetItemCheckState(14) == CheckState.Checked)
							val = val | OBDELIXOlRibbonItemTypes.olrRSS;
						if (listBox.GetItemCheckState(15) == CheckState.Checked)
							val = val | OBDELIXOlRibbonItemTypes.olrPostRead;
						if (listBox.GetItemCheckState(16) == CheckState.Checked)
							val = val | OBDELIXOlRibbonItemTypes.olrPostCompose;
						if (listBox.GetItemCheckState(17) == CheckState.Checked)
							val = val | OBDELIXOlRibbonItemTypes.olrSharingRead;
						if (listBox.GetItemCheckState(18) == CheckState.Checked)
							val = val | OBDELIXOlRibbonItemTypes.olrSharingCompose;
						// The rebuilt flags replace the incoming value only when an editor service
						// was found.
						value = val;
					}
				}
				catch(Exception ex) {
					// Any failure during the edit is reported in a message box, and the value
					// passed in is returned as it was.
					MessageBox.Show(ex.Message, ex.Source, MessageBoxButtons.OK, MessageBoxIcon.Error);
				}
			}
			// Either the rebuilt flags or the value unchanged when the service or context was
			// missing.
			return value;
		}
		/// <summary>
		/// Offers the drop-down style only when there is a component instance to edit. Otherwise it
		/// uses the base class's style.
		/// </summary>
		public override System.Drawing.Design.UITypeEditorEditStyle GetEditStyle(System.ComponentModel.ITypeDescriptorContext context)
		{
			if (context != null && context.Instance != null) {
				return System.Drawing.Design.UITypeEditorEditStyle.DropDown;
			}
			return base.GetEditStyle(context);
		}
	}
	#endregion
	/// <summary>
	/// Empty user control with a fixed Guid and no toolbox entry. It holds only its component
	/// container.
	/// </summary>
	[Guid("412D0254-52FB-434e-81EC-6B0A26A62DE4")]
	[ToolboxItem(false)]
	public class OBDELIXCustomTaskPane : System.Windows.Forms.UserControl {
		private System.ComponentModel.Container components = null;
		public OBDELIXCustomTaskPane() {
			InitializeComponent();
		}
		/// <summary>
		/// Disposes the component container only on an explicit dispose, not during finalization,
		/// then hands off to the base class.
		/// </summary>
		protected override void Dispose(bool disposing) {
			if (disposing) {
				if(components != null) {
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}
		#region Component Designer generated code
		/// <summary>
		/// Creates the container that Dispose releases.
		/// </summary>
		private void InitializeComponent() {
			components = new System.ComponentModel.Container();
		}

		#endregion
	}
}
