/*
 * Receives COM application events from Excel and Project hosts and forwards each one to an events
 * object supplied at connection time, releasing most of the COM arguments once that handler
 * returns. Each sink is hooked up by ConnectTo, which casts the host application to a connection
 * point container, finds the connection point for a fixed interface id, advises itself and keeps
 * the returned cookie. RemoveConnection unadvises and resets that cookie so ConnectTo can run
 * again. The Excel sink also drives the owner's sheet modules: window activation connects modules
 * whose custom document property matches the workbook, and a workbook close that is not cancelled
 * disconnects modules tied to that workbook. The Project sinks share their connection logic
 * through an abstract base that asks each subclass for its interface id, so the two differ only in
 * that id and in the events they implement.
 */
namespace ObroVik.MSO
{
	#region Usings

	using System;
	using System.ComponentModel;
	using System.ComponentModel.Design;
	using System.Reflection;
	using System.Runtime.InteropServices;
	using System.Windows.Forms;
	using Extensibility;
	using System.Security.Permissions;
	using ObroVik.MSO;

	#endregion Usings

	/// <summary>
	///		Base ObroVik add-in class.
	///		<p class="Remarks">Each automation add-in includes an ObroVik(TM) Add-in Module and a custom Add-in Module excluding add-ins for the Microsoft Outlook application which include ObroVik(TM) Outlook Add-in Module and a custom Add-in Module.</p>
	/// </summary>
	public partial class OBDELIXAddinModule : Component, IDTExtensibility2, ICustomTaskPaneConsumer, IRibbonExtensibility, IFormRegionStartup, UCOMIConnectionPointContainer,
		UCOMIEnumConnectionPoints
	{
		/// <summary>
		///		Microsoft Outlook application object event sink helper.
		/// </summary>
		public partial class OlNameSpaceEvents_SinkHelper : INameSpaceEvents, IDisposable
		{
			/// <summary>
			/// Forwards the notification only when an events object has been set, so it is a no-op
			/// before connection; there are no COM arguments to release here.
			/// </summary>
			void INameSpaceEvents.AutoDiscoverComplete()
			{
				if (events != null) events.DoAutoDiscoverComplete();
			}
		}

		/// <summary>
		///		Microsoft Excel application event sink helper.
		/// </summary>
		[ClassInterface(ClassInterfaceType.None)]
		public class ExcelApplicationEvents_SinkHelper
		: IExcelApplicationEvents, IDisposable
		{
			/// <summary>
			/// Connection point found by ConnectTo; it stays null until a successful lookup and is
			/// set back to null by RemoveConnection.
			/// </summary>
			private UCOMIConnectionPoint m_oConnectionPoint;
			/// <summary>
			/// Advise cookie; zero means not advised, and ConnectTo refuses to connect again while
			/// it is nonzero.
			/// </summary>
			private int m_Cookie;
			private bool disposed = false;
			/// <summary>
			/// Receives the forwarded events; it stays null unless ConnectTo is given an
			/// OBDELIXExcelAppEvents, and every handler checks it before forwarding.
			/// </summary>
			private OBDELIXExcelAppEvents events = null;
			private OBDELIXAddinModule owner;

			/// <summary>
			/// The constructor
			/// </summary>
			public ExcelApplicationEvents_SinkHelper(OBDELIXAddinModule owner)
			{
				// The cookie starts at zero so the first ConnectTo call is allowed through its
				// already-connected guard.
				this.m_oConnectionPoint = null;
				this.m_Cookie = 0;
				this.owner = owner;
			}

			/// <summary>
			/// The desstructor
			/// </summary>
			~ExcelApplicationEvents_SinkHelper() { this.Dispose(); }

			/// <summary>
			/// Releases all resources used by helper
			/// </summary>
			public void Dispose()
			{
				// The flag makes repeated calls, including the one from the finalizer, release the
				// connection point at most once; Dispose does not unadvise, which is left to
				// RemoveConnection.
				if (!this.disposed)
				{
					this.disposed = true;
					if (this.m_oConnectionPoint != null)
						Globals.ReleaseComObject(this.m_oConnectionPoint);
				}
				// Runs on every call, so after an explicit Dispose the finalizer does not run
				// Dispose a second time.
				GC.SuppressFinalize(this);
			}

			internal OBDELIXAddinModule Owner
			{
				get { return this.owner; }
			}

			/// <summary>
			/// Connect Excel ApplicationEvents event handler
			/// </summary>
			internal bool ConnectTo(object app, object events)
			{
				// A nonzero cookie means this sink is already advised; it returns false without
				// touching the existing connection.
				if (this.m_Cookie != 0)
					return false;
				// Any other type of events object is ignored, leaving the previous value (null on
				// first use), so the sink can connect but forward nothing.
				if (events is OBDELIXExcelAppEvents)
					this.events = events as OBDELIXExcelAppEvents;				
				try
				{
					// Fixed interface id of the outgoing event interface that FindConnectionPoint
					// looks up on the host.
					Guid oGuidCPApplicationEvents = new Guid("00024413-0000-0000-C000-000000000046");
					// Throws InvalidCastException if the host object is not a connection point
					// container; the catch below turns that into a false result.
					UCOMIConnectionPointContainer oContainer = (UCOMIConnectionPointContainer)app;
					oContainer.FindConnectionPoint(ref oGuidCPApplicationEvents, out this.m_oConnectionPoint);
					if (this.m_oConnectionPoint != null)
						this.m_oConnectionPoint.Advise(this, out this.m_Cookie);
					oContainer = null;
				}
				catch
				{
					// Any failure in the lookup or Advise gives false, and a connection point
					// found before the failure is kept in the field.
					return false;
				}
				// Success is judged only by a positive cookie, so a missing connection point
				// (Advise never called) also returns false.
				return (this.m_Cookie > 0);
			}

			/// <summary>
			/// Disconnect Excel ApplicationEvents event handler
			/// </summary>
			internal void RemoveConnection()
			{
				// The lock serialises concurrent disconnects on the same sink.
				lock (this)
				{
					try
					{
						// Unadvise needs both a cookie and the connection point; if either is
						// missing nothing is sent to the host.
						if (this.m_Cookie != 0 && this.m_oConnectionPoint != null)
						{
							this.m_oConnectionPoint.Unadvise(this.m_Cookie);
							Globals.ReleaseComObject(this.m_oConnectionPoint);
						}
					}
					catch { }
					finally
					{
						// Reset in finally so that even a failed Unadvise leaves the sink in the
						// not-connected state, allowing ConnectTo to succeed later.
						this.m_Cookie = 0;
						this.m_oConnectionPoint = null;
					}
				}
			}

			#region Excel ApplicationEvents Members

			/// <summary>
			/// Forwards without releasing; the interface method below releases the workbook after
			/// this returns.
			/// </summary>
			internal void DoNewWorkbook(object workbook)
			{
				if (this.events != null)
					this.events.DoNewWorkbook(workbook);
			}

			/// <summary>
			/// Host-raised entry point: forwards first, then releases the workbook, so the handler
			/// must not keep the reference after it returns.
			/// </summary>
			void IExcelApplicationEvents.NewWorkbook(object workbook)
			{
				this.DoNewWorkbook(workbook);
				Globals.ReleaseComObject(workbook);
			}

			/// <summary>
			/// Each handler follows the same order: forward when events is set, then release every
			/// COM argument passed in, whether or not a handler exists.
			/// </summary>
			void IExcelApplicationEvents.SheetSelectionChange(object sheet, object range)
			{
				if (this.events != null)
					this.events.DoSheetSelectionChange(sheet, range);
				Globals.ReleaseComObject(sheet);
				Globals.ReleaseComObject(range);
			}

			/// <summary>
			/// The cancel flag is passed by reference, so a value set by the handler goes back to
			/// the host before the arguments are released.
			/// </summary>
			void IExcelApplicationEvents.SheetBeforeDoubleClick(object sheet, object range, ref bool cancel)
			{
				if (this.events != null)
					this.events.DoSheetBeforeDoubleClick(sheet, range, ref cancel);
                Globals.ReleaseComObject(sheet);
                Globals.ReleaseComObject(range);
            }

			void IExcelApplicationEvents.SheetBeforeRightClick(object sheet, object range, ref bool cancel)
			{
				if (this.events != null)
					this.events.DoSheetBeforeRightClick(sheet, range, ref cancel);
                Globals.ReleaseComObject(sheet);
                Globals.ReleaseComObject(range);
            }

			void IExcelApplicationEvents.SheetActivate(object sheet)
			{
				if (this.events != null)
					this.events.DoSheetActivate(sheet);
                Globals.ReleaseComObject(sheet);
            }

			void IExcelApplicationEvents.SheetDeactivate(object sheet)
			{
				if (this.events != null)
					this.events.DoSheetDeactivate(sheet);
                Globals.ReleaseComObject(sheet);
            }

			void IExcelApplicationEvents.SheetCalculate(object sheet)
			{
				if (this.events != null)
					this.events.DoSheetCalculate(sheet);
                Globals.ReleaseComObject(sheet);
            }

			/// <summary>
			/// Sheet and range are both released after the handler runs, so the handler must finish
			/// using them synchronously.
			/// </summary>
			void IExcelApplicationEvents.SheetChange(object sheet, object range)
			{
				if (this.events != null)
					this.events.DoSheetChange(sheet, range);
                Globals.ReleaseComObject(sheet);
                Globals.ReleaseComObject(range);
            }

			/// <summary>
			/// Unlike DoNewWorkbook and DoWorkbookActivate, this method releases the workbook
			/// itself, so a caller passing a workbook here hands over that reference.
			/// </summary>
			internal void DoWorkbookOpen(object workbook)
			{
				if (this.events != null)
					this.events.DoWorkbookOpen(workbook);
                Globals.ReleaseComObject(workbook);
            }

			/// <summary>
			/// No release here because DoWorkbookOpen already released the workbook.
			/// </summary>
			void IExcelApplicationEvents.WorkbookOpen(object workbook)
			{
				this.DoWorkbookOpen(workbook);
			}

			/// <summary>
			/// Leaves releasing to the caller; the interface method below releases after
			/// forwarding.
			/// </summary>
			internal void DoWorkbookActivate(object workbook)
			{
				if (this.events != null)
					this.events.DoWorkbookActivate(workbook);
			}

			void IExcelApplicationEvents.WorkbookActivate(object workbook)
			{
				this.DoWorkbookActivate(workbook);
				Globals.ReleaseComObject(workbook);
			}

			void IExcelApplicationEvents.WorkbookDeactivate(object workbook)
			{
				if (this.events != null)
					this.events.DoWorkbookDeactivate(workbook);
                Globals.ReleaseComObject(workbook);
            }

			/// <summary>
			/// Gives the handler the first chance to cancel. Only when the close goes ahead is every
			/// connected sheet module whose parent workbook has the same FullName cleared and
			/// disconnected. The workbook is released whether or not the close was cancelled.
			/// </summary>
			internal void DoWorkbookBeforeClose(object workbook, ref bool cancel)
			{
				// Scratch values for the module scan; workbookObj holds each connected module's
				// Parent.
				object workbookObj = null;
				string workbookName = string.Empty;
				string curWorkbook = string.Empty;
				OBDELIXExcelSheetModule sheetMod = null;

				// The handler runs first and may set cancel, which decides whether any sheet
				// module is disconnected.
				if (this.events != null)
					this.events.DoWorkbookBeforeClose(workbook, ref cancel);
				if (!cancel)
				{
					try
					{
						// The workbook FullName and the host's Visible property are read through
						// late binding; modules are scanned only when the workbook is not null and
						// the host reports itself visible.
						if (workbook != null && Convert.ToBoolean(owner.HostApplication.GetType().InvokeMember("Visible", BindingFlags.GetProperty, null, this.owner.HostApplication, null)))
						{
							// FullName of the closing workbook is the key that connected sheet
							// modules are matched against.
							curWorkbook = Convert.ToString(workbook.GetType().InvokeMember("FullName", BindingFlags.GetProperty, null, workbook, null, System.Globalization.CultureInfo.CurrentUICulture));
							// Only entries whose Module is an OBDELIXExcelSheetModule are
							// considered; other module kinds are skipped.
							foreach (OBDELIXAddinAdditionalModuleItem obdelixItem in owner.Modules)
								if (obdelixItem.Module is OBDELIXExcelSheetModule)
								{
									sheetMod = obdelixItem.Module as OBDELIXExcelSheetModule;
									// Unconnected modules are skipped, since only a connected
									// module has a Parent to compare.
									if (sheetMod.IsConnected)
									{
										workbookObj = sheetMod.Parent;
										// The module's parent workbook FullName, read the same way
										// as the closing workbook's name for comparison.
										workbookName = Convert.ToString(workbookObj.GetType().InvokeMember("FullName", BindingFlags.GetProperty, null, workbookObj, null, System.Globalization.CultureInfo.CurrentUICulture));
										if (Globals.CompareOBDELIXStrings(workbookName, curWorkbook))
										{
											// Controls are cleared before the connection is
											// removed, while the module is still attached to its
											// worksheet.
											sheetMod.ClearControls();
											sheetMod.RemoveConnection();
										}
									}
								}
						}
					}
					catch { }
				}
                // Released even when the close was cancelled or an exception was swallowed above,
                // because the catch has no rethrow.
                Globals.ReleaseComObject(workbook);
            }

			/// <summary>
			/// Releasing is done inside DoWorkbookBeforeClose, so this method only forwards.
			/// </summary>
			void IExcelApplicationEvents.WorkbookBeforeClose(object workbook, ref bool cancel)
			{
				this.DoWorkbookBeforeClose(workbook, ref cancel);
			}

			void IExcelApplicationEvents.WorkbookBeforeSave(object workbook, bool saveAsUI, ref bool cancel)
			{
				if (this.events != null)
					this.events.DoWorkbookBeforeSave(workbook, saveAsUI, ref cancel);
                Globals.ReleaseComObject(workbook);
            }

			void IExcelApplicationEvents.WorkbookBeforePrint(object workbook, ref bool cancel)
			{
				if (this.events != null)
					this.events.DoWorkbookBeforePrint(workbook, ref cancel);
                Globals.ReleaseComObject(workbook);
            }

			/// <summary>
			/// Only the workbook is released here; the sheet argument is passed to the handler and
			/// not released by this method.
			/// </summary>
			void IExcelApplicationEvents.WorkbookNewSheet(object workbook, object sheet)
			{
				if (this.events != null)
					this.events.DoWorkbookNewSheet(workbook, sheet);
                Globals.ReleaseComObject(workbook);
            }

			void IExcelApplicationEvents.WorkbookAddinInstall(object workbook)
			{
				if (this.events != null)
					this.events.DoWorkbookAddinInstall(workbook);
                Globals.ReleaseComObject(workbook);
            }

			void IExcelApplicationEvents.WorkbookAddinUninstall(object workbook)
			{
				if (this.events != null)
					this.events.DoWorkbookAddinUninstall(workbook);
                Globals.ReleaseComObject(workbook);
            }

			void IExcelApplicationEvents.WindowResize(object workbook, object window)
			{
				if (this.events != null)
					this.events.DoWindowResize(workbook, window);
                Globals.ReleaseComObject(workbook);
                Globals.ReleaseComObject(window);
            }

			/// <summary>
			/// Connects sheet modules to worksheets of the activated workbook, then forwards the
			/// event. For example, if the workbook has a custom property whose name matches a
			/// module's PropertyId and whose value matches its PropertyValue, and the module's
			/// Worksheet names "Sheet1" while "Sheet1" is active, that module is connected and
			/// receives DoSheetActivate after the events handler has run.
			/// </summary>
			internal void DoWindowActivate(object workbook, object window)
			{
				object workbookObj = null, workbooksObj = null;
				object windowObj = null;
				string workbookName = string.Empty;
				string PropName = string.Empty, PropValue = string.Empty;
				string Selection = string.Empty, curWorkbook = string.Empty;
				// Unused local; the visible check below reads the owner's HostApplication
				// directly.
				object obj = this.owner.HostApplication;
				OBDELIXExcelSheetModule SheetMod;
				// Holds the last module in the loop that connected to the currently active sheet;
				// it is activated in the finally block.
				OBDELIXExcelSheetModule firstActiveSheet = null;

				try
				{
					// When the host is not visible the module scan is skipped entirely and only
					// the events handler is called.
					if (Convert.ToBoolean(this.owner.HostApplication.GetType().InvokeMember("Visible", BindingFlags.GetProperty, null, this.owner.HostApplication, null)))
					{
						// The Worksheets collection is kept for the Item lookups in the loop and
						// released in the finally block.
						workbooksObj = workbook.GetType().InvokeMember("Worksheets", BindingFlags.GetProperty, null, workbook, null);
						curWorkbook = Convert.ToString(workbook.GetType().InvokeMember("FullName", BindingFlags.GetProperty, null, workbook, null, System.Globalization.CultureInfo.CurrentUICulture));
						// ActiveSheet can fail, for example when there is no active sheet; the
						// failure is ignored and Selection stays empty.
						try
						{
							windowObj = workbook.GetType().InvokeMember("ActiveSheet", BindingFlags.GetProperty, null, workbook, null);
						}
						catch { }
						if (windowObj != null)
						{
							// The active sheet name is later compared with each module's Worksheet
							// to choose which module to activate.
							Selection = Convert.ToString(windowObj.GetType().InvokeMember("Name", BindingFlags.GetProperty, null, windowObj, null));
							Globals.ReleaseComObject(windowObj);
						}
						IDocumentProperties customProperties;
						foreach (OBDELIXAddinAdditionalModuleItem obdelixItem in this.owner.Modules)
						{
							if (obdelixItem.Module is OBDELIXExcelSheetModule)
							{
								SheetMod = obdelixItem.Module as OBDELIXExcelSheetModule;
								// The custom property is read only until one module's PropertyId
								// is found in the workbook; its name and value are then reused for
								// every later module.
								if (PropName == string.Empty)
								{
									IDocumentProperty customProperty = null;
									customProperties = null;
									try
									{
										customProperties = workbook.GetType().InvokeMember("CustomDocumentProperties", BindingFlags.GetProperty, null, workbook, null) as IDocumentProperties;
										// Indexing by the module's PropertyId throws if the
										// workbook lacks that property, which the catch swallows,
										// leaving PropName empty.
										customProperty = customProperties[SheetMod.PropertyId];
										PropName = customProperty.Name;
										PropValue = customProperty.Value.ToString();
									}
									catch { }
									finally
									{
										if (customProperty != null)
											Globals.ReleaseComObject(customProperty);
										if (customProperties != null)
											Globals.ReleaseComObject(customProperties);
									}
									// No matching property for this module, so it is skipped and
									// the lookup is tried again with the next module's PropertyId.
									if (PropName == string.Empty)
										continue;
								}
								windowObj = null;
								// Both the cached property name and value must match the module's
								// own id and value before it is connected.
								if (Globals.CompareOBDELIXStrings(PropName, SheetMod.PropertyId) && Globals.CompareOBDELIXStrings(PropValue, SheetMod.PropertyValue))
								{
									try
									{
										// Looks up the module's worksheet by name; a missing sheet
										// throws, is ignored, and leaves windowObj null so the
										// module is skipped.
										windowObj = workbooksObj.GetType().InvokeMember("Item", BindingFlags.GetProperty, null, workbooksObj, new object[] { SheetMod.Worksheet });
									}
									catch { }
									if (windowObj != null)
									{
										// A module already connected to a sheet of this same
										// workbook is left as it is; one connected elsewhere is
										// reconnected to this workbook's sheet.
										if (SheetMod.IsConnected)
										{
											workbookObj = SheetMod.WorksheetObj;
											// Goes from the connected worksheet to its parent
											// workbook to read that workbook's FullName.
											workbookObj = workbookObj.GetType().InvokeMember("Parent", BindingFlags.GetProperty, null, workbookObj, null);
											workbookName = Convert.ToString(workbookObj.GetType().InvokeMember("FullName", BindingFlags.GetProperty, null, workbookObj, null, System.Globalization.CultureInfo.CurrentUICulture));
											if (Globals.CompareOBDELIXStrings(workbookName, curWorkbook))
												continue;
										}
										// Only a successful connection can make the module the one
										// activated afterwards.
										if (SheetMod.ConnectTo(windowObj))
										{
											if (Globals.CompareOBDELIXStrings(SheetMod.Worksheet, Selection))
												firstActiveSheet = SheetMod;
										}
									}
								}
							}
						}
					}
					// The handler runs whether or not the host is visible; exceptions from the
					// late-bound calls above are not caught here and skip it.
					if (this.events != null)
						this.events.DoWindowActivate(workbook, window);
				}
				finally
				{
					// The finally block releases the Worksheets collection and activates the
					// chosen module even if an exception is leaving the method.
					if (workbooksObj != null)
						Globals.ReleaseComObject(workbooksObj);

					// Activation happens after the events handler, so the handler sees the window
					// activation before the module sees its sheet activation.
					if (firstActiveSheet != null)
						firstActiveSheet.DoSheetActivate();
				}
			}

			/// <summary>
			/// Releases the workbook and window only after DoWindowActivate returns normally; the
			/// finally inside DoWindowActivate does not release them.
			/// </summary>
			void IExcelApplicationEvents.WindowActivate(object workbook, object window)
			{
				this.DoWindowActivate(workbook, window);
				Globals.ReleaseComObject(workbook);
				Globals.ReleaseComObject(window);
            }

			void IExcelApplicationEvents.WindowDeactivate(object workbook, object window)
			{
				if (this.events != null)
					this.events.DoWindowDeactivate(workbook, window);
                Globals.ReleaseComObject(workbook);
                Globals.ReleaseComObject(window);
            }

			void IExcelApplicationEvents.SheetFollowHyperlink(object sheet, object hyperlink)
			{
				if (this.events != null)
					this.events.DoSheetFollowHyperlink(sheet, hyperlink);
                Globals.ReleaseComObject(sheet);
                Globals.ReleaseComObject(hyperlink);
            }

			void IExcelApplicationEvents.SheetPivotTableUpdate(object sheet, object target)
			{
				if (this.events != null)
					this.events.DoSheetPivotTableUpdate(sheet, target);
                Globals.ReleaseComObject(sheet);
                Globals.ReleaseComObject(target);
            }

			void IExcelApplicationEvents.WorkbookPivotTableCloseConnection(object workbook, object target)
			{
				if (this.events != null)
					this.events.DoWorkbookPivotTableCloseConnection(workbook, target);
                Globals.ReleaseComObject(workbook);
                Globals.ReleaseComObject(target);
            }

			void IExcelApplicationEvents.WorkbookPivotTableOpenConnection(object workbook, object target)
			{
				if (this.events != null)
					this.events.DoWorkbookPivotTableOpenConnection(workbook, target);
                Globals.ReleaseComObject(workbook);
                Globals.ReleaseComObject(target);
            }

			/// <summary>
			/// The sync event type is a value and needs no release; only the workbook is released.
			/// </summary>
			void IExcelApplicationEvents.WorkbookSync(object workbook, OBDELIXSyncEventType syncEventType)
			{
				if (this.events != null)
					this.events.DoWorkbookSync(workbook, syncEventType);
                Globals.ReleaseComObject(workbook);
            }

			/// <summary>
			/// The URL and flags are plain values; the handler can cancel the import through the
			/// ref flag before the workbook and map are released.
			/// </summary>
			void IExcelApplicationEvents.WorkbookBeforeXmlImport(object workbook, object map, string url, bool isRefresh, ref bool cancel)
			{
				if (this.events != null)
					this.events.DoWorkbookBeforeXmlImport(workbook, map, url, isRefresh, ref cancel);
                Globals.ReleaseComObject(workbook);
                Globals.ReleaseComObject(map);
            }

			void IExcelApplicationEvents.WorkbookAfterXmlImport(object workbook, object map, bool isRefresh, ADXxlXmlImportResult result)
			{
				if (this.events != null)
					this.events.DoWorkbookAfterXmlImport(workbook, map, isRefresh, result);
                Globals.ReleaseComObject(workbook);
                Globals.ReleaseComObject(map);
            }

			void IExcelApplicationEvents.WorkbookBeforeXmlExport(object workbook, object map, string url, ref bool cancel)
			{
				if (this.events != null)
					this.events.DoWorkbookBeforeXmlExport(workbook, map, url, ref cancel);
                Globals.ReleaseComObject(workbook);
                Globals.ReleaseComObject(map);
            }

			void IExcelApplicationEvents.WorkbookAfterXmlExport(object workbook, object map, string url, ADXxlXmlExportResult result)
			{
				if (this.events != null)
					this.events.DoWorkbookAfterXmlExport(workbook, map, url, result);
                Globals.ReleaseComObject(workbook);
                Globals.ReleaseComObject(map);
            }

			/// <summary>
			/// Description and sheet arrive as strings, so only the workbook needs releasing.
			/// </summary>
			void IExcelApplicationEvents.WorkbookRowsetComplete(object workbook, string description, string sheet, bool success)
			{
				if (this.events != null)
					this.events.DoWorkbookRowsetComplete(workbook, description, sheet, success);
                Globals.ReleaseComObject(workbook);
            }

			/// <summary>
			/// No COM arguments arrive with this event, so there is nothing to release.
			/// </summary>
			void IExcelApplicationEvents.AfterCalculate()
			{
				if (this.events != null)
					this.events.DoAfterCalculate();
			}
			#endregion
		}

		/// <summary>
		///		Microsoft Project applicaiton event sink base class.
		/// </summary>
		[ClassInterface(ClassInterfaceType.None)]
		public abstract class ProjectApplicationEvents_BaseLogic : IDisposable
		{
            
			/// <summary>
			/// The constructor
			/// </summary>
			public ProjectApplicationEvents_BaseLogic(OBDELIXAddinModule owner)
			{
				// The cookie starts at zero so the first ConnectTo call passes the
				// already-connected guard.
				this.m_oConnectionPoint = null;
				this.m_Cookie = 0;
				this.owner = owner;
			}


            /// <summary>
            /// Connection point and cookie stay private; subclasses reach the connection only
            /// through ConnectTo and RemoveConnection.
            /// </summary>
            private UCOMIConnectionPoint m_oConnectionPoint;
			private int m_Cookie;
			protected OBDELIXAddinModule owner;
			/// <summary>
			/// Each subclass returns the interface id string that ConnectTo turns into the Guid for
			/// FindConnectionPoint.
			/// </summary>
			protected abstract string GetGUID();
			private bool disposed = false;

			/// <summary>
			/// The desstructor
			/// </summary>
			~ProjectApplicationEvents_BaseLogic() { this.Dispose(); }

			/// <summary>
			/// Releases all resources used by helper
			/// </summary>
			public void Dispose()
			{
				// The flag keeps the connection point from being released twice when both Dispose
				// and the finalizer run.
				if (!this.disposed)
				{
					this.disposed = true;
					if (this.m_oConnectionPoint != null)
						Globals.ReleaseComObject(this.m_oConnectionPoint);
				}
				GC.SuppressFinalize(this);
			}

			/// <summary>
			/// Protected so each subclass's event methods can forward through it; it stays null
			/// unless ConnectTo receives an OBDELIXProjectAppEvents.
			/// </summary>
			protected OBDELIXProjectAppEvents events = null;
			internal OBDELIXAddinModule Owner
			{
				get { return this.owner; }
			}

			/// <summary>
			/// Same sequence as the Excel sink, except the interface id comes from the subclass's
			/// GetGUID override.
			/// </summary>
			internal bool ConnectTo(object app, object events)
			{
				if (this.m_Cookie != 0)
					return false;
				if (events is OBDELIXProjectAppEvents)
					this.events = events as OBDELIXProjectAppEvents;
				
				try
				{
					// A string that is not a valid GUID makes the Guid constructor throw, which
					// the catch turns into a false result.
					Guid oGuidCPApplicationEvents = new Guid(this.GetGUID());
					UCOMIConnectionPointContainer oContainer = (UCOMIConnectionPointContainer)app;
					oContainer.FindConnectionPoint(ref oGuidCPApplicationEvents, out this.m_oConnectionPoint);
					if (this.m_oConnectionPoint != null)
						this.m_oConnectionPoint.Advise(this, out this.m_Cookie);
					oContainer = null;
				}
				catch
				{
					return false;
				}
				// Success is judged only by a positive cookie, so a connection point that was not
				// found also yields false.
				return (this.m_Cookie > 0);
			}

			internal void RemoveConnection()
			{
				// The lock serialises concurrent disconnects on the same sink.
				lock (this)
				{
					try
					{
						if (this.m_Cookie != 0 && this.m_oConnectionPoint != null)
						{
							this.m_oConnectionPoint.Unadvise(this.m_Cookie);
							Globals.ReleaseComObject(this.m_oConnectionPoint);
						}
					}
					catch { }
					finally
					{
						// Cleared in finally so a failed Unadvise still leaves the sink ready for
						// a later ConnectTo.
						this.m_Cookie = 0;
						this.m_oConnectionPoint = null;
					}
				}
			}
		}

		/// <summary>
		///		Microsoft Project applicaiton event sink helper, Project 2002.
		/// </summary>
		[ClassInterface(ClassInterfaceType.None)]
		public class ProjectApplicationEvents_SinkHelper : ProjectApplicationEvents_BaseLogic, IProjectApplicationEvents
		{
			/// <summary>
			/// The constructor
			/// </summary>
			public ProjectApplicationEvents_SinkHelper(OBDELIXAddinModule owner)
				: base(owner)
			{
			}

            /// <summary>
            /// The desstructor
            /// </summary>
            ~ProjectApplicationEvents_SinkHelper() { this.Dispose(); }

			/// <summary>
			/// Called by the base ConnectTo to select the connection point this sink advises on.
			/// </summary>
			protected override string GetGUID()
			{
				return "7B7597D0-0C9F-11D0-8C43-00A0C904DCD4";
			}

			void IProjectApplicationEvents.NewProject(object project)
			{
				if (this.events != null)
					this.events.DoNewProject(project);
                Globals.ReleaseComObject(project);
            }

			/// <summary>
			/// A handler that sets cancel passes its decision back to the host before the task is
			/// released.
			/// </summary>
			void IProjectApplicationEvents.ProjectBeforeTaskDelete(object task, ref bool cancel)
			{
				if (this.events != null)
					this.events.DoProjectBeforeTaskDelete(task, ref cancel);
                Globals.ReleaseComObject(task);
            }

			void IProjectApplicationEvents.ProjectBeforeResourceDelete(object resource, ref bool cancel)
			{
				if (this.events != null)
					this.events.DoProjectBeforeResourceDelete(resource, ref cancel);
                Globals.ReleaseComObject(resource);
            }

			void IProjectApplicationEvents.ProjectBeforeAssignmentDelete(object assignment, ref bool cancel)
			{
				if (this.events != null)
					this.events.DoProjectBeforeAssignmentDelete(assignment, ref cancel);
                Globals.ReleaseComObject(assignment);
            }

			/// <summary>
			/// The field id and new value are passed through unchanged; only the task object is
			/// released afterwards.
			/// </summary>
			void IProjectApplicationEvents.ProjectBeforeTaskChange(object task, OBDELIXField pjField, object newVal, ref bool cancel)
			{
				if (this.events != null)
					this.events.DoProjectBeforeTaskChange(task, pjField, newVal, ref cancel);
                Globals.ReleaseComObject(task);
            }

			void IProjectApplicationEvents.ProjectBeforeResourceChange(object resource, OBDELIXField pjField, object newVal, ref bool cancel)
			{
				if (this.events != null)
					this.events.DoProjectBeforeResourceChange(resource, pjField, newVal, ref cancel);
                Globals.ReleaseComObject(resource);
            }

			void IProjectApplicationEvents.ProjectBeforeAssignmentChange(object assignment, OBDELIXAssignmentField pjAssignmentField, object newVal, ref bool cancel)
			{
				if (this.events != null)
					this.events.DoProjectBeforeAssignmentChange(assignment, pjAssignmentField, newVal, ref cancel);
                Globals.ReleaseComObject(assignment);
            }

			void IProjectApplicationEvents.ProjectBeforeTaskNew(object project, ref bool cancel)
			{
				if (this.events != null)
					this.events.DoProjectBeforeTaskNew(project, ref cancel);
                Globals.ReleaseComObject(project);
            }

			void IProjectApplicationEvents.ProjectBeforeResourceNew(object project, ref bool cancel)
			{
				if (this.events != null)
					this.events.DoProjectBeforeResourceNew(project, ref cancel);
                Globals.ReleaseComObject(project);
            }

			void IProjectApplicationEvents.ProjectBeforeAssignmentNew(object project, ref bool cancel)
			{
				if (this.events != null)
					this.events.DoProjectBeforeAssignmentNew(project, ref cancel);
                Globals.ReleaseComObject(project);
            }

			void IProjectApplicationEvents.ProjectBeforeClose(object project, ref bool cancel)
			{
				if (this.events != null)
					this.events.DoProjectBeforeClose(project, ref cancel);
                Globals.ReleaseComObject(project);
            }

			void IProjectApplicationEvents.ProjectBeforePrint(object project, ref bool cancel)
			{
				if (this.events != null)
					this.events.DoProjectBeforePrint(project, ref cancel);
                Globals.ReleaseComObject(project);
            }

			void IProjectApplicationEvents.ProjectBeforeSave(object project, bool saveAsUi, ref bool cancel)
			{
				if (this.events != null)
					this.events.DoProjectBeforeSave(project, saveAsUi, ref cancel);
                Globals.ReleaseComObject(project);
            }

			void IProjectApplicationEvents.ProjectCalculate(object project)
			{
				if (this.events != null)
					this.events.DoProjectCalculate(project);
                Globals.ReleaseComObject(project);
            }
		}

		/// <summary>
		///		Microsoft Project applicaiton event sink helper, Project 2003 or newer.
		/// </summary>
		[ClassInterface(ClassInterfaceType.None)]
		public partial class ProjectApplicationEvents2_SinkHelper : ProjectApplicationEvents_BaseLogic, IProjectApplicationEvents2
		{
			/// <summary>
			/// The constructor
			/// </summary>
			public ProjectApplicationEvents2_SinkHelper(OBDELIXAddinModule owner)
				: base(owner)
			{
			}

            /// <summary>
            /// The desstructor
            /// </summary>
            ~ProjectApplicationEvents2_SinkHelper() { this.Dispose(); }

			/// <summary>
			/// The interface id for this sink; it differs from the other Project sink's id, so the
			/// two advise on different connection points.
			/// </summary>
			protected override string GetGUID()
			{
				return "5066D7C4-1ED7-48C4-ACE7-299E109D368C";
			}

			void IProjectApplicationEvents2.NewProject(object project)
			{
				if (this.events != null)
					this.events.DoNewProject(project);
                Globals.ReleaseComObject(project);
			}

			void IProjectApplicationEvents2.ProjectBeforeTaskDelete(object task, ref bool cancel)
			{
				if (this.events != null)
					this.events.DoProjectBeforeTaskDelete(task, ref cancel);
                Globals.ReleaseComObject(task);
            }

			void IProjectApplicationEvents2.ProjectBeforeResourceDelete(object resource, ref bool cancel)
			{
				if (this.events != null)
					this.events.DoProjectBeforeResourceDelete(resource, ref cancel);
                Globals.ReleaseComObject(resource);
            }

			void IProjectApplicationEvents2.ProjectBeforeAssignmentDelete(object assignment, ref bool cancel)
			{
				if (this.events != null)
					this.events.DoProjectBeforeAssignmentDelete(assignment, ref cancel);
                Globals.ReleaseComObject(assignment);
            }

			void IProjectApplicationEvents2.ProjectBeforeTaskChange(object task, OBDELIXField pjField, object newVal, ref bool cancel)
			{
				if (this.events != null)
					this.events.DoProjectBeforeTaskChange(task, pjField, newVal, ref cancel);
                Globals.ReleaseComObject(task);
            }

			void IProjectApplicationEvents2.ProjectBeforeResourceChange(object resource, OBDELIXField pjField, object newVal, ref bool cancel)
			{
				if (this.events != null)
					this.events.DoProjectBeforeResourceChange(resource, pjField, newVal, ref cancel);
                Globals.ReleaseComObject(resource);
            }

			void IProjectApplicationEvents2.ProjectBeforeAssignmentChange(object assignment, OBDELIXAssignmentField pjAssignmentField, object newVal, ref bool cancel)
			{
				if (this.events != null)
					this.events.DoProjectBeforeAssignmentChange(assignment, pjAssignmentField, newVal, ref cancel);
                Globals.ReleaseComObject(assignment);
            }

			void IProjectApplicationEvents2.ProjectBeforeTaskNew(object project, ref bool cancel)
			{
				if (this.events != null)
					this.events.DoProjectBeforeTaskNew(project, ref cancel);
                Globals.ReleaseComObject(project);
            }

			void IProjectApplicationEvents2.ProjectBeforeResourceNew(object project, ref bool cancel)
			{
				if (this.events != null)
					this.events.DoProjectBeforeResourceNew(project, ref cancel);
                Globals.ReleaseComObject(project);
            }

			void IProjectApplicationEvents2.ProjectBeforeAssignmentNew(object project, ref bool cancel)
			{
				if (this.events != null)
					this.events.DoProjectBeforeAssignmentNew(project, ref cancel);
                Globals.ReleaseComObject(project);
            }

			void IProjectApplicationEvents2.ProjectBeforeClose(object project, ref bool cancel)
			{
				if (this.events != null)
					this.events.DoProjectBeforeClose(project, ref cancel);
                Globals.ReleaseComObject(project);
            }

			void IProjectApplicationEvents2.ProjectBeforePrint(object project, ref bool cancel)
			{
				if (this.events != null)
					this.events.DoProjectBeforePrint(project, ref cancel);
                Globals.ReleaseComObject(project);
            }

			void IProjectApplicationEvents2.ProjectBeforeSave(object project, bool saveAsUi, ref bool cancel)
			{
				if (this.events != null)
					this.events.DoProjectBeforeSave(project, saveAsUi, ref cancel);
                Globals.ReleaseComObject(project);
            }

			void IProjectApplicationEvents2.ProjectCalculate(object project)
			{
				if (this.events != null)
					this.events.DoProjectCalculate(project);
                Globals.ReleaseComObject(project);
            }

			/// <summary>
			/// The goal area number is a value, so only the window is released.
			/// </summary>
			void IProjectApplicationEvents2.WindowGoalAreaChange(object window, int goalArea)
			{
				if (this.events != null)
					this.events.DoWindowGoalAreaChange(window, goalArea);
                Globals.ReleaseComObject(window);
            }

			/// <summary>
			/// All three object arguments, including the selection type, are released after the
			/// handler returns.
			/// </summary>
			void IProjectApplicationEvents2.WindowSelectionChange(object window, object selection, object selType)
			{
				if (this.events != null)
					this.events.DoWindowSelectionChange(window, selection, selType);
                Globals.ReleaseComObject(window);
                Globals.ReleaseComObject(selection);
                Globals.ReleaseComObject(selType);
            }

			/// <summary>
			/// Window, both views and the info object are released; the flag is a plain value.
			/// </summary>
			void IProjectApplicationEvents2.WindowBeforeViewChange(object window, object prevView, object newView, bool projectHasViewWindow, object info)
			{
				if (this.events != null)
					this.events.DoWindowBeforeViewChange(window, prevView, newView, projectHasViewWindow, info);
                Globals.ReleaseComObject(window);
                Globals.ReleaseComObject(prevView);
                Globals.ReleaseComObject(newView);
                Globals.ReleaseComObject(info);
            }

			void IProjectApplicationEvents2.WindowViewChange(object window, object prevView, object newView, bool success)
			{
				if (this.events != null)
					this.events.DoWindowViewChange(window, prevView, newView, success);
                Globals.ReleaseComObject(window);
                Globals.ReleaseComObject(prevView);
                Globals.ReleaseComObject(newView);
            }

			void IProjectApplicationEvents2.WindowActivate(object activatedWindow)
			{
				if (this.events != null)
					this.events.DoWindowActivate(activatedWindow);
                Globals.ReleaseComObject(activatedWindow);
            }

			void IProjectApplicationEvents2.WindowDeactivate(object deactivatedWindow)
			{
				if (this.events != null)
					this.events.DoWindowDeactivate(deactivatedWindow);
                Globals.ReleaseComObject(deactivatedWindow);
            }

			void IProjectApplicationEvents2.WindowSidepaneDisplayChange(object window, bool close)
			{
				if (this.events != null)
					this.events.DoWindowSidepaneDisplayChange(window, close);
                Globals.ReleaseComObject(window);
            }

			/// <summary>
			/// The id and flag are values; only the window needs releasing.
			/// </summary>
			void IProjectApplicationEvents2.WindowSidepaneTaskChange(object window, int id, bool isGoalArea)
			{
				if (this.events != null)
					this.events.DoWindowSidepaneTaskChange(window, id, isGoalArea);
                Globals.ReleaseComObject(window);
            }

			/// <summary>
			/// Only a bool arrives, so the event is forwarded with nothing to release.
			/// </summary>
			void IProjectApplicationEvents2.WorkpaneDisplayChange(bool displayState)
			{
				if (this.events != null)
					this.events.DoWorkpaneDisplayChange(displayState);
			}
		}
	}
}
