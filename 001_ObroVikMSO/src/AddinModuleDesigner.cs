/*
 * A Visual Studio design-time designer for OBDELIXAddinModule components. At construction it
 * refuses to load unless a DTTools COM class is registered and its IsRegistered call returns
 * something other than 2. Methods that talk to Visual Studio first call GetDTE, which finds the
 * automation object in the Running Object Table and leaves it in dteObj; they then make late-bound
 * calls on the first active project. Scan methods walk that project's code model to fill a ListBox
 * with classes derived from a given base type. Verbs create components inside designer
 * transactions, rewrite host .config files, or rebuild with COM registration, hooking build events
 * that read mode, primaryOutput and the currentProject fields. Component-change handlers enforce
 * uniqueness and keep image indices in range.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using System.Xml;
using System.Collections;
using System.Diagnostics;
using System.Runtime.InteropServices;
using System.Reflection;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Configuration.Install;
using System.Drawing.Design;
using System.Windows.Forms.Design;

using System.IO;

namespace ObroVik.MSO
{
	#region AddinModuleDesigner
	internal class AddinModuleDesigner : System.Windows.Forms.Design.ComponentDocumentDesigner 
	{
		/// <summary>
		/// Set to a new Guid each time Initialize runs.
		/// </summary>
		private Guid regMenuGroup;
		/// <summary>
		/// The component being designed, or null when it is not an OBDELIXAddinModule; most
		/// handlers below dereference it without a check.
		/// </summary>
		private OBDELIXAddinModule instance = null;
		/// <summary>
		/// Kept so that Dispose can detach the same five handlers that Initialize attached.
		/// </summary>
		private IComponentChangeService iComponentChangeService = null;
		/// <summary>
		/// Built on the first read of Verbs and then reused, so registry changes made later are not
		/// picked up by this designer instance.
		/// </summary>
		private DesignerVerbCollection verbCollection = null;
		/// <summary>
		/// The object GetDTE last bound to. GetDTE only assigns it when a running-object entry
		/// matches, so otherwise the previous value stays.
		/// </summary>
		private Object dteObj = null;
		/// <summary>
		/// Backing store for EditRibbonControls; this class stores the value and does nothing else
		/// with it.
		/// </summary>
		private int editRibbonControls = 0;
		/// <summary>
		/// Re-entrancy guard for ComponentPropertyChanged. Propagating Ribbons to child controls
		/// and rolling back a duplicate Tag both raise ComponentChanged again, and this flag makes
		/// those nested events do nothing.
		/// </summary>
		private bool locked = false;
		/// <summary>
		/// Maps verb text (a registry subkey name) to "assemblyName:typeName". Verbs fills it and
		/// OnVerbCommandsEx reads it. SortedList keeps the keys ordered, so the extra verbs appear
		/// sorted by name.
		/// </summary>
		private SortedList commands = null;
		/// <summary>
		/// Set by OnVerbRegister or OnVerbUnregister. VSLangRebuild and DoAfterBuild read it, and
		/// DoAfterBuild sets it back to Unknown.
		/// </summary>
		private OBDELIXMode mode = OBDELIXMode.Unknown;
		/// <summary>
		/// Output file path computed before a register or unregister build. DoBeforeBuild uses its
		/// folder. DoAfterBuild acts only when it is non-empty and the file exists, and then clears
		/// it.
		/// </summary>
		private string primaryOutput = string.Empty;
		/// <summary>
		/// Project being rebuilt. VSLangRebuild reads it, and DoBeforeBuild sets it to null so that
		/// later build-begin events do nothing.
		/// </summary>
		private IVSProject currentProject = null;
		private string currentProjectKind = string.Empty;
		/// <summary>
		/// Filled by DoBeforeBuild and passed to RegistrationRunner.Execute in DoAfterBuild,
		/// together with the project kind and the configuration name.
		/// </summary>
		private string currentProjectFolder = string.Empty;
		private string currentConfigurationName = string.Empty;

		/// <summary>
		/// Tries three ProgIDs in order and takes the first one that resolves. If none is
		/// registered, it shows a message box and throws, so the designer is never created.
		/// </summary>
		public AddinModuleDesigner()
		{
			Type utilsObjType = Type.GetTypeFromProgID("OBDELIXUtils.DTTools");
			if(utilsObjType==null)
				utilsObjType = Type.GetTypeFromProgID("ADXVCSUtils.DTTools");
			if(utilsObjType==null)
				utilsObjType = Type.GetTypeFromProgID("ADXVBUtils.DTTools");
			if(utilsObjType==null)
			{
				MessageBox.Show("Class DTTools is not registered.", "ObroVik .NET", MessageBoxButtons.OK, MessageBoxIcon.Error);
				throw new Exception("Class DTTools is not registered.");
			}

			// The COM object lives only for this check and is released in the finally block,
			// whether or not the check throws.
			Object utilsObj = Activator.CreateInstance(utilsObjType);
			try
			{
				// IsRegistered is called late-bound and its result is converted to int. A value of
				// 2 blocks the designer; OnVerbAbout interprets the other values.
				if(Convert.ToInt32(utilsObj.GetType().InvokeMember("IsRegistered", BindingFlags.InvokeMethod , null, utilsObj, null)) == 2)
				{
					MessageBox.Show("The trial period of ObroVik .NET is expired.", "ObroVik .NET", MessageBoxButtons.OK, MessageBoxIcon.Error);
					throw new Exception("ObroVik library is not activated.");
				}
			}
			finally
			{
				if(utilsObj!=null)
				{
					Globals.ReleaseComObject(utilsObj);
					utilsObj = null;
				}
			}
		}

		/// <summary>
		/// Returns the cached field without calling GetDTE, so it is null until a method that calls
		/// GetDTE has found Visual Studio.
		/// </summary>
		public Object DTEObj
		{
			get{return this.dteObj;}
		}

		/// <summary>
		/// Enumerates every running-object entry and accepts one of two shapes. A display name that
		/// starts with "!VisualStudio.DTE" and ends with this process's id is taken directly; for
		/// example, with process id 4120, "!VisualStudio.DTE:4120" passes both tests. An entry
		/// whose name has a .sln extension is bound as a solution object; its Parent is taken as
		/// the DTE when that DTE's main window handle equals this process's main window.
		/// </summary>
		private void GetDTE()
		{
			int fetched;
			UCOMIRunningObjectTable monikerTable;
			int _hwnd = 0;

			// The reserved argument must be 0.
			Win32.GetRunningObjectTable(0, out monikerTable);
			UCOMIEnumMoniker monikerEnumerator;
			monikerTable.EnumRunning(out monikerEnumerator);
			// Starts the enumeration from the first entry in the table.
			monikerEnumerator.Reset();

			UCOMIMoniker[] currentMoniker = new UCOMIMoniker[1];
			bool getFromFirstDTE = false;
			string processId = Process.GetCurrentProcess().Id.ToString();

			try
			{
				// If reading the main window handle throws, getFromFirstDTE is set, and the first
				// .sln entry found is accepted without comparing handles.
				_hwnd = Process.GetCurrentProcess().MainWindowHandle.ToInt32();
			}
			catch
			{
				getFromFirstDTE = true;
			}

			// Next returns 0 while it fetched an entry. When the table is exhausted without a
			// match, the method returns without touching dteObj again.
			while(monikerEnumerator.Next(1, currentMoniker, out fetched) == 0)
			{
				UCOMIBindCtx bindCtx;
				string displayName;
				// Each moniker gets a fresh bind context, which GetDisplayName needs.
				Win32.CreateBindCtx(0, out bindCtx);
				currentMoniker[0].GetDisplayName(bindCtx, null, out displayName);

				if (displayName.StartsWith("!VisualStudio.DTE") && displayName.EndsWith(processId))
				{
					monikerTable.GetObject(currentMoniker[0], out this.dteObj);
					return;
				}
				else if(Path.HasExtension(displayName) && Globals.CompareOBDELIXStrings(Path.GetExtension(displayName), ".sln"))
				{
					monikerTable.GetObject(currentMoniker[0], out this.dteObj);

					// Solution, then Parent, then MainWindow, then HWnd is read late-bound. A
					// failure here propagates to the caller, because GetDTE has no catch.
					Object _parent = this.dteObj.GetType().InvokeMember("Parent", BindingFlags.GetProperty, null, this.dteObj, null);
					Object _mainWindow = _parent.GetType().InvokeMember("MainWindow", BindingFlags.GetProperty, null, _parent, null);
					int _dteHwnd = Convert.ToInt32(_mainWindow.GetType().InvokeMember("HWnd", BindingFlags.GetProperty, null, _mainWindow, null));

					if(_hwnd == _dteHwnd || getFromFirstDTE)
					{
						// Replaces the solution object with its parent DTE, so dteObj always ends
						// up as the DTE when this branch succeeds.
						this.dteObj = _parent;
						return;
					}
					else
						this.dteObj = null;
				}
				
			}
		}
		
		/// <summary>
		/// Returns true when any base in the code class's Bases collection resolves to baseType or
		/// a subclass of it. A base that cannot be loaded, or that loads but does not derive, is
		/// searched recursively through its own Bases. This follows chains through project classes:
		/// for MyPage : MyBase : OBDELIXOlPropertyPage, MyBase is not loadable at design time, the
		/// recursion reaches "OBDELIXOlPropertyPage", and that name becomes
		/// "ObroVik.MSO.OBDELIXOlPropertyPage", which resolves. Any exception during the walk makes
		/// the result false.
		/// </summary>
		private bool ProcessBases(Object classObj, Type baseType)
		{
			Object codeElement = null;
			Object bases = null;
			try
			{
				bases = classObj.GetType().InvokeMember("Bases", BindingFlags.GetProperty, null, classObj, null);
				int cnt = Convert.ToInt32(bases.GetType().InvokeMember("Count", BindingFlags.GetProperty, null, bases, null));
				// Code-model collections are indexed from 1 up to Count.
				for (int j=1; j<=cnt; j++)
				{
					codeElement = null;
					try
					{
						codeElement = bases.GetType().InvokeMember("Item", BindingFlags.InvokeMethod, null, bases, new Object[] {j});
						// Only class bases and C++ base elements are followed; interfaces and
						// other kinds are skipped.
						vsCMElement _kind = (vsCMElement) Convert.ToInt32(codeElement.GetType().InvokeMember("Kind", BindingFlags.GetProperty, null, codeElement, null));
						if(_kind ==  vsCMElement.vsCMElementClass ||
							_kind ==  vsCMElement.vsCMElementVCBase)
						{
							string _fullName =  Convert.ToString(codeElement.GetType().InvokeMember("FullName", BindingFlags.GetProperty, null, codeElement, null));
							// C++ code-model names use "::" as the separator, so they are turned
							// into .NET dotted form before lookup.
							_fullName = _fullName.Replace("::", ".");
							// A name with no namespace is assumed to be in ObroVik.MSO. Example:
							// "OBDELIXOlPropertyPage" becomes
							// "ObroVik.MSO.OBDELIXOlPropertyPage".
							if(_fullName.IndexOf(".")==-1)
								_fullName = "ObroVik.MSO." + _fullName;

							// The lookup ignores case and does not throw. It tries the default
							// type lookup first and then baseType's own assembly, so library types
							// resolve even when the default lookup fails.
							Type _type = Type.GetType(_fullName, false, true);
							if(_type==null)
								_type = baseType.Assembly.GetType(_fullName, false, true);
							if(_type!=null)
							{
								if(_type.IsSubclassOf(baseType) || _type.Equals(baseType))
									return true;
								else
								{
									if(ProcessBases(codeElement, baseType))
										return true;
								}
							}
							else
							{
								if(ProcessBases(codeElement, baseType))
									return true;
							}
						}
					}
					finally
					{
						// This finally also runs when the loop returns true from inside the try,
						// so each fetched base element is released on every path.
						if(codeElement!=null)
							Globals.ReleaseComObject(codeElement);
					}
				}
			}
			catch{}
			finally
			{
				if(bases != null)
					Globals.ReleaseComObject(bases);
			}
			return false;
		}

		/// <summary>
		/// Adds one entry to listBox when the class derives from baseType. With asProgId, the first
		/// ProgIdAttribute found supplies the entry, and the class full name is the fallback.
		/// Without asProgId, the full name is always used. Names are written with "." in place of
		/// "::".
		/// </summary>
		private void ProcessClass(Object _class, ListBox listBox, Type baseType, bool asProgId)
		{
			String _name;
			Object _attribute = null;
			Object _attributes = null;
			vsCMAccess _access = (vsCMAccess) Convert.ToInt32(_class.GetType().InvokeMember("Access", BindingFlags.GetProperty, null, _class, null));
			if(this.ProcessBases(_class, baseType))
			{
				if(asProgId)
				{
					try
					{
						bool found = false;
						_attributes = _class.GetType().InvokeMember("Attributes", BindingFlags.GetProperty, null, _class, null);
						int cnt = Convert.ToInt32(_attributes.GetType().InvokeMember("Count", BindingFlags.GetProperty, null, _attributes, null));
                        
						for (int j=1; j<=cnt; j++)
						{
							_attribute = null;
							try
							{
								_attribute = _attributes.GetType().InvokeMember("Item", BindingFlags.InvokeMethod, null, _attributes, new Object[] {j});

								// Attribute names are compared in full, after the same "::" to "."
								// conversion used for class names.
								String atrName = Convert.ToString(_attribute.GetType().InvokeMember("FullName", BindingFlags.GetProperty, null, _attribute, null)).Replace("::", ".");
							
								if(Globals.CompareOBDELIXStrings(atrName, "System.Runtime.InteropServices.ProgIdAttribute"))
								{
									found = true;
									_name =  Convert.ToString(_attribute.GetType().InvokeMember("Value", BindingFlags.GetProperty, null, _attribute, null));
									// Double-quote characters in the attribute's Value text are
									// removed. For example, a value of "\"MyAddin.Page\"" is added
									// as MyAddin.Page.
									_name = _name.Replace("\"", String.Empty);
									listBox.Items.Add(_name);
									// Only the first ProgIdAttribute counts.
									break;
								}
							}
							finally
							{
								if(_attribute!=null)
									Globals.ReleaseComObject(_attribute);
							}
						}

						if(!found)
						{
							_name =  Convert.ToString(_class.GetType().InvokeMember("FullName", BindingFlags.GetProperty, null, _class, null));
							listBox.Items.Add(_name.Replace("::", "."));
						}
					}
					finally
					{
						if(_attributes!=null)
							Globals.ReleaseComObject(_attributes);
					}
				}
				else
				{
					_name =  Convert.ToString(_class.GetType().InvokeMember("FullName", BindingFlags.GetProperty, null, _class, null));
					listBox.Items.Add(_name.Replace("::", "."));
                }
			}
		}

		/// <summary>
		/// Recurses through a namespace's Members. Classes go to ProcessClass, nested namespaces
		/// recurse, and other kinds are ignored. There is no catch here, so a failing call
		/// propagates to the caller after the current element and the Members collection are
		/// released.
		/// </summary>
		private void ProcessNamespace(Object _namespace, ListBox listBox, Type baseType, bool asProgId)
		{
			Object codeElement = null;
			Object bases = null;
			try
			{
				bases = _namespace.GetType().InvokeMember("Members", BindingFlags.GetProperty, null, _namespace, null);
				int cnt = Convert.ToInt32(bases.GetType().InvokeMember("Count", BindingFlags.GetProperty, null, bases, null));
                for (int j=1; j<=cnt; j++)
				{
					codeElement = null;
					try
					{
						codeElement = bases.GetType().InvokeMember("Item", BindingFlags.InvokeMethod, null, bases, new Object[] {j});
						vsCMElement _kind = (vsCMElement) Convert.ToInt32(codeElement.GetType().InvokeMember("Kind", BindingFlags.GetProperty, null, codeElement, null));
						switch (_kind) 
						{
							case (vsCMElement.vsCMElementClass):
								this.ProcessClass(codeElement, listBox, baseType, asProgId);
								break;
							case (vsCMElement.vsCMElementNamespace):
								this.ProcessNamespace(codeElement, listBox, baseType, asProgId);
								break;
							default:
								break;
						}
					}
					finally
					{
						if(codeElement!=null)
							Globals.ReleaseComObject(codeElement);
					}
				}
			}
			finally
			{
				if(bases != null)
					Globals.ReleaseComObject(bases);
			}
		}

		/// <summary>
		/// Walks a project or project item. An item with a FileCodeModel has its top-level classes
		/// and namespaces processed. An item without one is treated as a container, such as a
		/// folder, and its own ProjectItems are walked recursively.
		/// </summary>
		private void ProcessItems(Object rootObj, ListBox listBox, Type baseType, bool asProgId)
		{
			Object projectItem = null;
			Object fileCodeModel = null;
			Object codeElements = null;
			Object codeElement = null;
			Object projectItems = null;
			
			try
			{
				projectItems = rootObj.GetType().InvokeMember("ProjectItems", BindingFlags.GetProperty, null, rootObj, null);
				int cnt = Convert.ToInt32(projectItems.GetType().InvokeMember("Count", BindingFlags.GetProperty, null, projectItems, null));
				for (int i=1; i<=cnt; i++)
				{
					projectItem = null;
					try
					{
						projectItem = projectItems.GetType().InvokeMember("Item", BindingFlags.InvokeMethod, null, projectItems, new Object[] {i});
						fileCodeModel = projectItem.GetType().InvokeMember("FileCodeModel", BindingFlags.GetProperty, null, projectItem, null);
						if(fileCodeModel != null)
						{
							codeElements = fileCodeModel.GetType().InvokeMember("CodeElements", BindingFlags.GetProperty, null, fileCodeModel, null);
							int cnt2 = Convert.ToInt32(codeElements.GetType().InvokeMember("Count", BindingFlags.GetProperty, null, codeElements, null));
							for (int j=1; j<=cnt2; j++)
							{
								codeElement = null;
								try
								{
									codeElement = codeElements.GetType().InvokeMember("Item", BindingFlags.InvokeMethod, null, codeElements, new Object[] {j});
									// Only top-level classes and namespaces are inspected here;
									// classes inside namespaces are reached through
									// ProcessNamespace.
									vsCMElement _kind = (vsCMElement) Convert.ToInt32(codeElement.GetType().InvokeMember("Kind", BindingFlags.GetProperty, null, codeElement, null));
									switch (_kind) 
									{
										case (vsCMElement.vsCMElementClass):
											this.ProcessClass(codeElement, listBox, baseType, asProgId);
											break;
										case (vsCMElement.vsCMElementNamespace):
											this.ProcessNamespace(codeElement, listBox, baseType, asProgId);
											break;
										default:
											break;
									}
								}
								finally
								{
									if(codeElement!=null)
										Globals.ReleaseComObject(codeElement);
								}
							}
						}
						else
							this.ProcessItems(projectItem, listBox, baseType, asProgId);
					}
					finally
					{
						// The item's COM objects are released in reverse order of acquisition once
						// the item is finished.
						if(codeElements != null)
							Globals.ReleaseComObject(codeElements);
						if(fileCodeModel != null)
							Globals.ReleaseComObject(fileCodeModel);
						if(projectItem != null)
							Globals.ReleaseComObject(projectItem);
					}
				}
			}
			finally
			{
				if(projectItems!=null)
					Globals.ReleaseComObject(projectItems);
			}
		}

		private void FindRGSFiles(Object rootObj, ListBox listBox)
		{
			Object projectItem = null;
			Object projectItems = null;
			try
			{
				projectItems = rootObj.GetType().InvokeMember("ProjectItems", BindingFlags.GetProperty, null, rootObj, null);
				int cnt = Convert.ToInt32(projectItems.GetType().InvokeMember("Count", BindingFlags.GetProperty, null, projectItems, null));
				for (int i=1; i<=cnt; i++)
				{
					projectItem = null;
					try
					{
						projectItem = projectItems.GetType().InvokeMember("Item", BindingFlags.InvokeMethod, null, projectItems, new Object[] {i});
					}
					finally
					{
						if(projectItem != null)
							Globals.ReleaseComObject(projectItem);
					}
				}
			}
			finally
			{
				if(projectItems!=null)
					Globals.ReleaseComObject(projectItems);
			}
		}

		/// <summary>
		/// Looks through every project in the solution for names that contain the active project's
		/// name and also contain "Shim" after position 0. For example, with active project
		/// "MyAddin", the name "MyAddinShim" has "Shim" at index 7 and qualifies. The method throws
		/// when no Visual Studio instance is found and returns quietly when no project is active.
		/// </summary>
		public void ScanShimProjects(ListBox listBox)
		{
			Object project = null;
			Object activeProject = null;
			Object projects = null;
			Object solution = null;

			this.GetDTE();
			if(this.dteObj == null)
				throw new ApplicationException("Error: The active process of Visual Studio is not found.");

			Array activeProjects = this.dteObj.GetType().InvokeMember("ActiveSolutionProjects", BindingFlags.GetProperty, null, this.dteObj, null) as Array;
			if(activeProjects.Length==0)
				return;

			try
			{
				// BeginUpdate is paired with the EndUpdate in the finally block, so list painting
				// resumes even if a COM call throws.
				listBox.BeginUpdate();
				activeProject = activeProjects.GetValue(0);
				string _projectName = Convert.ToString(activeProject.GetType().InvokeMember("Name", BindingFlags.GetProperty, null, activeProject, null));
				solution =  this.dteObj.GetType().InvokeMember("Solution", BindingFlags.GetProperty, null, this.dteObj, null);
				projects = solution.GetType().InvokeMember("Projects", BindingFlags.GetProperty, null, solution, null);
				int cnt = Convert.ToInt32(projects.GetType().InvokeMember("Count", BindingFlags.GetProperty, null, projects, null));
				for (int i=1; i<=cnt; i++)
				{
					project = null;
					try
					{
						project = projects.GetType().InvokeMember("Item", BindingFlags.InvokeMethod, null, projects, new Object[] {i});
						string _name = Convert.ToString(project.GetType().InvokeMember("Name", BindingFlags.GetProperty, null, project, null));
						if(Globals.IndexOfOBDELIXString(_name, _projectName)>=0 && Globals.IndexOfOBDELIXString(_name, "Shim")>0)
						{
							this.FindRGSFiles(project, listBox);
						}
					}
					finally
					{
						if(project != null)
							Globals.ReleaseComObject(project);
					}
				}
			}
			finally
			{
				listBox.EndUpdate();
				if(projects!=null)
					Globals.ReleaseComObject(projects);
				if(solution!=null)
					Globals.ReleaseComObject(solution);
				// The active project, the projects collection and the solution are released here.
				// Each matched project is released inside the loop.
				if(activeProject!=null)
					Globals.ReleaseComObject(activeProject);
			}
		}

		/// <summary>
		/// Lists, by full name, the classes in the first active project that derive from
		/// OBDELIXAddinAdditionalModule.
		/// </summary>
		public void ScanAdditionalModules(ListBox listBox)
		{
			Object proj = null;

			this.GetDTE();
			if(this.dteObj == null)
				throw new ApplicationException("Error: The active process of Visual Studio is not found.");

			Array activeProjects = this.dteObj.GetType().InvokeMember("ActiveSolutionProjects", BindingFlags.GetProperty, null, this.dteObj, null) as Array;
			if(activeProjects.Length==0)
				return;
			try
			{
				proj = activeProjects.GetValue(0);
				string _kind = Convert.ToString(proj.GetType().InvokeMember("Kind", BindingFlags.GetProperty, null, proj, null));
				// The scan is skipped for a project whose Kind equals this GUID string; the list
				// is then left as it was.
				if(!Globals.CompareOBDELIXStrings(_kind, "{656346D9-4656-40DA-A068-22D5425D4639}"))
				{
					listBox.BeginUpdate();
					this.ProcessItems(proj, listBox, typeof(OBDELIXAddinAdditionalModule), false);
				}
			}
			finally
			{
				listBox.EndUpdate();
				if(proj!=null)
					Globals.ReleaseComObject(proj);
			}
		}

		/// <summary>
		/// Lists classes in the active project that derive from OBDELIXOlPropertyPage. With
		/// asProgId, each entry is the class's ProgId when it has one.
		/// </summary>
		public void ScanOlPropertyPages(ListBox listBox, bool asProgId)
		{
			Object proj = null;

			this.GetDTE();
			if(this.dteObj == null)
				throw new ApplicationException("Error: The active process of Visual Studio is not found.");

			Array activeProjects = this.dteObj.GetType().InvokeMember("ActiveSolutionProjects", BindingFlags.GetProperty, null, this.dteObj, null) as Array;
			if(activeProjects.Length==0)
				return;
			try
			{
				proj = activeProjects.GetValue(0);
				string _kind = Convert.ToString(proj.GetType().InvokeMember("Kind", BindingFlags.GetProperty, null, proj, null));
				if(!Globals.CompareOBDELIXStrings(_kind, "{656346D9-4656-40DA-A068-22D5425D4639}"))
				{
					listBox.BeginUpdate();
					this.ProcessItems(proj, listBox, typeof(OBDELIXOlPropertyPage), asProgId);
				}
			}
			finally
			{
				listBox.EndUpdate();
				if(proj!=null)
					Globals.ReleaseComObject(proj);
			}
		}
		
		/// <summary>
		/// Lists classes in the active project that derive from System.Windows.Forms.UserControl,
		/// using the same ProgId rule as ScanOlPropertyPages.
		/// </summary>
		public void ScanTaskPanes(ListBox listBox, bool asProgId)
		{
			Object proj = null;
			
			this.GetDTE();
			if(this.dteObj == null)
				throw new ApplicationException("Error: The active process of Visual Studio is not found.");

			Array activeProjects = this.dteObj.GetType().InvokeMember("ActiveSolutionProjects", BindingFlags.GetProperty, null, this.dteObj, null) as Array;
			if(activeProjects.Length==0)
				return;
			try
			{
				proj = activeProjects.GetValue(0);
				string _kind = Convert.ToString(proj.GetType().InvokeMember("Kind", BindingFlags.GetProperty, null, proj, null));
				if(!Globals.CompareOBDELIXStrings(_kind, "{656346D9-4656-40DA-A068-22D5425D4639}"))
				{
					listBox.BeginUpdate();
					this.ProcessItems(proj, listBox, typeof(UserControl), asProgId);
				}
			}
			finally
			{
				listBox.EndUpdate();
				if(proj!=null)
					Globals.ReleaseComObject(proj);
			}
		}

		/// <summary>
		/// Returns the first active project without releasing it, so releasing the COM object is
		/// left to the caller. It returns null when no project is active.
		/// </summary>
		public Object GetActiveProject()
		{
			this.GetDTE();
			if(this.dteObj == null)
				throw new ApplicationException("Error: The active process of Visual Studio is not found.");

			Array activeProjects = this.dteObj.GetType().InvokeMember("ActiveSolutionProjects", BindingFlags.GetProperty, null, this.dteObj, null) as Array;
			if(activeProjects.Length==0)
				return null;

			return activeProjects.GetValue(0);
		}

		/// <summary>
		/// Builds the verb array once. When the host process module name contains DEVENV,
		/// VCSEXPRESS or VBEXPRESS, each plugin subkey under the registry path is read. Its "VS2003
		/// Commands" default value names an assembly, and each child key's default value names a
		/// type; these become commands entries. Layout: two register verbs (Express hosts only),
		/// ten fixed "Add" verbs, one verb per command, then Events, Host configuration and About
		/// as the last three. For example, Express with two commands gives 13+2+2 = 17 slots: 0–1
		/// register, 2–11 add, 12–13 commands, 14–16 the final three.
		/// </summary>
		public override System.ComponentModel.Design.DesignerVerbCollection Verbs
		{
			get
			{
				if(this.verbCollection == null)
				{
					int nVerbs = 13;
					int addVerbs = 0;
					commands = new SortedList();
				    string _desc;
					string _module = System.Diagnostics.Process.GetCurrentProcess().MainModule.ModuleName;
					if(Globals.IndexOfOBDELIXString(_module, "DEVENV")>=0
						|| Globals.IndexOfOBDELIXString(_module, "VCSEXPRESS")>=0
						|| Globals.IndexOfOBDELIXString(_module, "VBEXPRESS")>=0)
					{
						string subKeyName = @"SOFTWARE\ObroVik\InstalledProducts\ObroVik 2007 for .NET\Plugins";

						try
						{
							using(OBDELIXRegistry hkParent = OBDELIXRegistry.LocalMachine.OpenKey(subKeyName, false))
							{
								// Registry wrappers whose CurrentKey is null stand for missing
								// keys, so absent plugins or command groups are skipped rather
								// than failing.
								if(hkParent.CurrentKey != null)
								{
									string[] hkChild = hkParent.CurrentKey.GetSubKeyNames();
									for(int j = 0; j < hkChild.Length; j++)
									{
										using(OBDELIXRegistry hkChildItem = OBDELIXRegistry.OpenSubKey(hkParent,hkChild[j], false))
										{
											if(hkChildItem.CurrentKey != null)
											{
												using(OBDELIXRegistry hkChild2 = OBDELIXRegistry.OpenSubKey(hkChildItem, "VS2003 Commands", false))
												{
													if(hkChild2.CurrentKey != null)
													{
														// The default value of the "VS2003 Commands" key, or
														// empty when it is not set; it becomes the part
														// before the colon in each entry.
														_desc = (string)hkChild2.CurrentKey.GetValue(string.Empty, string.Empty);
														string[] hkSubChild = hkChild2.CurrentKey.GetSubKeyNames();
														for(int k = 0; k < hkSubChild.Length; k++)
														{
															using(OBDELIXRegistry hkSubChildItem = OBDELIXRegistry.OpenSubKey(hkChild2,hkSubChild[k], false))
															{
																if(hkSubChildItem.CurrentKey != null)
																{															
																	string name = (string) hkSubChildItem.CurrentKey.GetValue("", string.Empty);
																	// Child keys with an empty default value add no
																	// command. A repeated subkey name from a later
																	// plugin overwrites the earlier entry.
																	if(name != string.Empty)
																	{
																		this.commands[hkSubChild[k]] = _desc + ":" + name;
																	}
																}
															}
														}
													}
												}
											}
										}
									}
								}
							}
						}
						catch
						{
						}
					}

					if(Globals.IndexOfOBDELIXString(_module, "VCSEXPRESS")>=0 || Globals.IndexOfOBDELIXString(_module, "VBEXPRESS")>=0)
						addVerbs = 2;
					// The array size uses the same command count as the loop below, so the last
					// three fixed verbs always land after the command verbs.
					DesignerVerb[] verbs = new DesignerVerb[nVerbs + this.commands.GetKeyList().Count + addVerbs];
					if (addVerbs > 0)
					{
						verbs[0] = new DesignerVerb("Register OBDELIX Project", new EventHandler(this.OnVerbRegister));
						verbs[1] = new DesignerVerb("Unregister OBDELIX Project", new EventHandler(this.OnVerbUnregister));
					}
					verbs[0+addVerbs] = new DesignerVerb("Add CommandBar", new EventHandler(this.OnVerbAddCommandBar));
					verbs[1+addVerbs] = new DesignerVerb("Add Explorer CommandBar", new EventHandler(this.OnVerbAddOlExplorerCommandBar));
					verbs[2+addVerbs] = new DesignerVerb("Add Inspector CommandBar", new EventHandler(this.OnVerbAddOlInspectorCommandBar));
                    verbs[3+addVerbs] = new DesignerVerb("Add Built-in Control Connector", new EventHandler(this.OnVerbAddBuiltInControl));
					verbs[4+addVerbs] = new DesignerVerb("Add Keyboard Shortcut", new EventHandler(this.OnVerbAddShortcut));
					verbs[5+addVerbs] = new DesignerVerb("Add Outlook Bar Shortcut Manager", new EventHandler(this.OnVerbAddOlShortcut));
					verbs[6+addVerbs] = new DesignerVerb("Add Ribbon Tab", new EventHandler(this.OnVerbAddRibbonTab));
					verbs[7+addVerbs] = new DesignerVerb("Add Ribbon Command", new EventHandler(this.OnVerbAddRibbonCommand));
					verbs[8+addVerbs] = new DesignerVerb("Add Ribbon Quick Access Toolbar", new EventHandler(this.OnVerbAddRibbonQAT));
					verbs[9+addVerbs] = new DesignerVerb("Add Ribbon Office Menu", new EventHandler(this.OnVerbAddRibbonOfficeMenu));
					for(int i = 0; i < this.commands.GetKeyList().Count; i++)
						verbs[10 + addVerbs + i] = new DesignerVerb((string)this.commands.GetKeyList()[i], new EventHandler(this.OnVerbCommandsEx));
                    verbs[verbs.Length - 3] = new DesignerVerb("Add Events", new EventHandler(this.OnVerbAddEvents));
                    verbs[verbs.Length - 2] = new DesignerVerb("Host configuration", new EventHandler(this.OnVerbHostConfig));
                    verbs[verbs.Length - 1] = new DesignerVerb("About...", new EventHandler(this.OnVerbAbout));
                    verbCollection = new DesignerVerbCollection(verbs);
				}
				
				return verbCollection;
			}
		}

		/// <summary>
		/// Adds an F1 help keyword to the help context and shows help for it. It needs the
		/// component to be sited, because the help service comes from Component.Site.
		/// </summary>
		private void addKeyword(object sender, EventArgs e) 
		{
			IHelpService helpService = (IHelpService) Component.Site.GetService(typeof(IHelpService));
			helpService.AddContextAttribute("keyword", "IHelpService interface", HelpKeywordType.F1Keyword);
			helpService.ShowHelpFromKeyword("IHelpService interface");		
		}

		/// <summary>
		/// Removes the same keyword that addKeyword adds.
		/// </summary>
		private void removeKeyword(object sender, EventArgs e) 
		{
			IHelpService helpService = (IHelpService) Component.Site.GetService(typeof(IHelpService));
			helpService.RemoveContextAttribute("keyword", "IHelpService interface");		
		}

		/// <summary>
		/// base.Initialize must run first: it records the component, and GetService resolves
		/// services through that component's site.
		/// </summary>
		public override void Initialize(IComponent component)
		{
			base.Initialize (component);
			this.regMenuGroup = Guid.NewGuid();
            this.instance = component as OBDELIXAddinModule;
			this.iComponentChangeService = (IComponentChangeService)this.GetService(typeof(IComponentChangeService));

			// The handlers are attached only when the change service exists; Dispose checks the
			// same field before detaching them.
			if(this.iComponentChangeService!=null)
			{
				iComponentChangeService.ComponentAdding += new ComponentEventHandler(this.ComponentAdding);
				iComponentChangeService.ComponentAdded += new ComponentEventHandler(this.ComponentAdded);
				iComponentChangeService.ComponentChanged += new ComponentChangedEventHandler(this.ComponentPropertyChanged);
				iComponentChangeService.ComponentChanging += new ComponentChangingEventHandler(this.ComponentPropertyChanging);
				iComponentChangeService.ComponentRemoving += new ComponentEventHandler(this.ComponentRemoving);
			}
		}

		/// <summary>
		/// Asks DTTools for a type name by number. It creates and releases a new COM instance on
		/// each call and throws when none of the three ProgIDs is registered. The numbers used in
		/// this class are 1, 2, 3, 4, 18 and 19.
		/// </summary>
		private String GetTypeName(int index)
		{
			String typeName = "";
			Type utilsObjType = Type.GetTypeFromProgID("OBDELIXUtils.DTTools");
			if(utilsObjType==null)
				utilsObjType = Type.GetTypeFromProgID("ADXVCSUtils.DTTools");
			if(utilsObjType==null)
				utilsObjType = Type.GetTypeFromProgID("ADXVBUtils.DTTools");
			if(utilsObjType==null)
				throw new Exception("Class DTTools is not registered.");
			Object VSUtilsObj = Activator.CreateInstance(utilsObjType);
			typeName = Convert.ToString(VSUtilsObj.GetType().InvokeMember("GetTypeName", BindingFlags.InvokeMethod, null, VSUtilsObj, new Object[] {index}));
			Globals.ReleaseComObject(VSUtilsObj);
			VSUtilsObj = null;
			return typeName;
		}

		/// <summary>
		/// Resolves the type through the designer host and does nothing if it is unknown. The
		/// component is created inside a transaction, so adding it is one undo step; disposing the
		/// transaction without Commit cancels it. CommandBarName is set to the site name the host
		/// gave the new component, when that property exists and is a string. The new component is
		/// then selected so the property grid shows it.
		/// </summary>
		protected void OnVerbAddCommandBar(Object sender, EventArgs e)
		{
			#region OnVerbAddCommandBar
			IDesignerHost host = this.GetService(typeof(IDesignerHost)) as IDesignerHost; 
			if(host!=null)
			{
				Type cmBarType = host.GetType(GetTypeName(1));
				if(cmBarType != null)
				{
					using(DesignerTransaction t = host.CreateTransaction("Creating new ObroVik.MSO.OBDELIXCommandBar..."))
					{
						IComponent component = host.CreateComponent(cmBarType);

						PropertyDescriptor cmBarPropDescr = TypeDescriptor.GetProperties(component)["CommandBarName"];
						if(cmBarPropDescr!=null && cmBarPropDescr.PropertyType==typeof(string))
							cmBarPropDescr.SetValue(component, component.Site.Name);

						t.Commit();

						ISelectionService selSvc = this.GetService(typeof(ISelectionService)) as ISelectionService;
						if(selSvc != null)
							selSvc.SetSelectedComponents(new IComponent[]{component});
					}
				}
			}
			#endregion
		}
		
		/// <summary>
		/// Same steps as OnVerbAddCommandBar with type number 2, and it also sets a bool Temporary
		/// property to true when the component has one.
		/// </summary>
		protected void OnVerbAddOlExplorerCommandBar(Object sender, EventArgs e)
		{
			#region OnVerbAddOlExplorerCommandBar
			IDesignerHost host = this.GetService(typeof(IDesignerHost)) as IDesignerHost; 
			if(host!=null)
			{
				Type cmBarType = host.GetType(GetTypeName(2));
				if(cmBarType != null)
				{
					using(DesignerTransaction t = host.CreateTransaction("Creating new ObroVik.MSO.OBDELIXOlExplorerCommandBar..."))
					{
						IComponent component = host.CreateComponent(cmBarType);

						PropertyDescriptor cmBarPropDescr = TypeDescriptor.GetProperties(component)["CommandBarName"];
						if(cmBarPropDescr!=null && cmBarPropDescr.PropertyType==typeof(string))
							cmBarPropDescr.SetValue(component, component.Site.Name);

						cmBarPropDescr = TypeDescriptor.GetProperties(component)["Temporary"];
						if(cmBarPropDescr!=null && cmBarPropDescr.PropertyType==typeof(bool))
							cmBarPropDescr.SetValue(component, true);

						t.Commit();

						ISelectionService selSvc = this.GetService(typeof(ISelectionService)) as ISelectionService;
						if(selSvc != null)
							selSvc.SetSelectedComponents(new IComponent[]{component});
					}
				}
			}
			#endregion
		}
	
		/// <summary>
		/// Same steps as OnVerbAddOlExplorerCommandBar with type number 3.
		/// </summary>
		protected void OnVerbAddOlInspectorCommandBar(Object sender, EventArgs e)
		{
			#region OnVerbAddOlInspectorCommandBar
			IDesignerHost host = this.GetService(typeof(IDesignerHost)) as IDesignerHost; 
			if(host!=null)
			{
				Type cmBarType = host.GetType(GetTypeName(3));
				if(cmBarType != null)
				{
					using(DesignerTransaction t = host.CreateTransaction("Creating new ObroVik.MSO.OBDELIXOlInspectorCommandBar..."))
					{
						IComponent component = host.CreateComponent(cmBarType);

						PropertyDescriptor cmBarPropDescr = TypeDescriptor.GetProperties(component)["CommandBarName"];
						if(cmBarPropDescr!=null && cmBarPropDescr.PropertyType==typeof(string))
							cmBarPropDescr.SetValue(component, component.Site.Name);

						cmBarPropDescr = TypeDescriptor.GetProperties(component)["Temporary"];
						if(cmBarPropDescr!=null && cmBarPropDescr.PropertyType==typeof(bool))
							cmBarPropDescr.SetValue(component, true);

						t.Commit();

						ISelectionService selSvc = this.GetService(typeof(ISelectionService)) as ISelectionService;
						if(selSvc != null)
							selSvc.SetSelectedComponents(new IComponent[]{component});
					}
				}
			}
			#endregion
		}

		/// <summary>
		/// Creates the component for type number 4 in one transaction, selects it, and sets no
		/// properties.
		/// </summary>
		protected void OnVerbAddBuiltInControl(Object sender, EventArgs e)
		{
			#region OnVerbAddBuiltInControl
			IDesignerHost host = this.GetService(typeof(IDesignerHost)) as IDesignerHost; 
			if(host!=null)
			{
				Type csType = host.GetType(GetTypeName(4));
				if(csType != null)
				{
					using(DesignerTransaction t = host.CreateTransaction("Creating new ObroVik.MSO.OBDELIXBuiltInControl..."))
					{
						IComponent component = host.CreateComponent(csType);

						t.Commit();

						ISelectionService selSvc = this.GetService(typeof(ISelectionService)) as ISelectionService;
						if(selSvc != null)
							selSvc.SetSelectedComponents(new IComponent[]{component});
					}
				}
			}
			#endregion
		}

		/// <summary>
		/// Creates the component for type number 18 in one transaction and selects it.
		/// </summary>
		protected void OnVerbAddShortcut(Object sender, EventArgs e)
		{
			#region OnVerbAddShortcut
			IDesignerHost host = this.GetService(typeof(IDesignerHost)) as IDesignerHost; 
			if(host!=null)
			{
				Type csType = host.GetType(GetTypeName(18));
				if(csType != null)
				{
					using(DesignerTransaction t = host.CreateTransaction("Creating new ObroVik.MSO.OBDELIXKeyboardShortcut..."))
					{
						IComponent component = host.CreateComponent(csType);

						t.Commit();

						ISelectionService selSvc = this.GetService(typeof(ISelectionService)) as ISelectionService;
						if(selSvc != null)
							selSvc.SetSelectedComponents(new IComponent[]{component});
					}
				}
			}
			#endregion
		}		
		/// <summary>
		/// Creates the component for type number 19 in one transaction and selects it.
		/// </summary>
		protected void OnVerbAddOlShortcut(Object sender, EventArgs e)
		{
			#region OnVerbAddOlShortcut
			IDesignerHost host = this.GetService(typeof(IDesignerHost)) as IDesignerHost; 
			if(host!=null)
			{
				Type csType = host.GetType(GetTypeName(19));
				if(csType != null)
				{
					using(DesignerTransaction t = host.CreateTransaction("Creating new ObroVik.MSO.OBDELIXOlBarShortcutManager..."))
					{
						IComponent component = host.CreateComponent(csType);

						t.Commit();

						ISelectionService selSvc = this.GetService(typeof(ISelectionService)) as ISelectionService;
						if(selSvc != null)
							selSvc.SetSelectedComponents(new IComponent[]{component});
					}
				}
			}
			#endregion
		}

		/// <summary>
		/// Clears Ribbons flags for hosts that are missing from the module's SupportedApps, then
		/// sets the caption. For example, with SupportedApps = Excel|Word and a component carrying
		/// Excel, Word and Outlook ribbons, the Outlook flag is cleared while Excel and Word stay.
		/// A SupportedApps of 0 sets msrNone. Flags other than these five are left untouched.
		/// </summary>
		private void SetRibbonDefault(IADXRibbonComponent ribbonControl, string name)
		{
			OBDELIXOfficeHostApp allApps = this.instance.SupportedApps;
			if(allApps == 0)
			{
				ribbonControl.Ribbons = OBDELIXRibbons.msrNone;
			}
			else
			{
				OBDELIXRibbons ribbons = ribbonControl.Ribbons;
				if((allApps & OBDELIXOfficeHostApp.ohaExcel)==0)
					ribbons &= ~OBDELIXRibbons.msrExcel;
				if((allApps & OBDELIXOfficeHostApp.ohaAccess)==0)
					ribbons &= ~OBDELIXRibbons.msrAccess;
				if((allApps & OBDELIXOfficeHostApp.ohaPowerPoint)==0)
					ribbons &= ~OBDELIXRibbons.msrPowerPoint;
				if((allApps & OBDELIXOfficeHostApp.ohaWord)==0)
					ribbons &= ~OBDELIXRibbons.msrWord;
				if((allApps & OBDELIXOfficeHostApp.ohaOutlook)==0)
					ribbons &= ~OBDELIXRibbons.msrOutlook;	
				ribbonControl.Ribbons = ribbons;
			}
			ribbonControl.Caption = name;
		}

		/// <summary>
		/// The ribbon verbs look up the type by a fixed name. Their defaults are applied after
		/// Commit, so the caption and ribbon mask are set outside the committed transaction.
		/// </summary>
		protected void OnVerbAddRibbonTab(Object sender, EventArgs e)
		{
			#region OnVerbAddRibbonTab
			IDesignerHost host = this.GetService(typeof(IDesignerHost)) as IDesignerHost; 
			if(host!=null)
			{
				Type cmBarType = host.GetType("ObroVik.MSO.OBDELIXRibbonTab");
				if(cmBarType != null)
				{
					using(DesignerTransaction t = host.CreateTransaction("Creating a new ObroVik.MSO.OBDELIXRibbonTab..."))
					{
						IComponent component = host.CreateComponent(cmBarType);
						t.Commit();

						ISelectionService selSvc = this.GetService(typeof(ISelectionService)) as ISelectionService;
						if(selSvc != null)
							selSvc.SetSelectedComponents(new IComponent[]{component});

						this.SetRibbonDefault(component as IADXRibbonComponent, component.Site.Name);
					}
				}
			}
			#endregion
		}

		/// <summary>
		/// Same steps as OnVerbAddRibbonTab, for the ribbon command type.
		/// </summary>
		protected void OnVerbAddRibbonCommand(Object sender, EventArgs e)
		{
			#region OnVerbAddRibbonCommand
			IDesignerHost host = this.GetService(typeof(IDesignerHost)) as IDesignerHost; 
			if(host!=null)
			{
				Type cmBarType = host.GetType("ObroVik.MSO.OBDELIXRibbonCommand");
				if(cmBarType != null)
				{
					using(DesignerTransaction t = host.CreateTransaction("Creating a new ObroVik.MSO.OBDELIXRibbonCommand..."))
					{
						IComponent component = host.CreateComponent(cmBarType);
						t.Commit();

						ISelectionService selSvc = this.GetService(typeof(ISelectionService)) as ISelectionService;
						if(selSvc != null)
							selSvc.SetSelectedComponents(new IComponent[]{component});

						this.SetRibbonDefault(component as IADXRibbonComponent, component.Site.Name);
					}
				}
			}
			#endregion
		}

		/// <summary>
		/// Same steps as OnVerbAddRibbonTab, for the quick access toolbar type.
		/// </summary>
		protected void OnVerbAddRibbonQAT(Object sender, EventArgs e)
		{
			#region OnVerbAddRibbonQAT
			IDesignerHost host = this.GetService(typeof(IDesignerHost)) as IDesignerHost; 
			if(host!=null)
			{
				Type cmBarType = host.GetType("ObroVik.MSO.OBDELIXRibbonQuickAccessToolbar");
				if(cmBarType != null)
				{
					using(DesignerTransaction t = host.CreateTransaction("Creating a new ObroVik.MSO.OBDELIXRibbonQuickAccessToolbar..."))
					{
						IComponent component = host.CreateComponent(cmBarType);
						t.Commit();

						ISelectionService selSvc = this.GetService(typeof(ISelectionService)) as ISelectionService;
						if(selSvc != null)
							selSvc.SetSelectedComponents(new IComponent[]{component});

						this.SetRibbonDefault(component as IADXRibbonComponent, component.Site.Name);
					}
				}
			}
			#endregion
		}

		/// <summary>
		/// Same steps as OnVerbAddRibbonTab, for the office menu type.
		/// </summary>
		protected void OnVerbAddRibbonOfficeMenu(Object sender, EventArgs e)
		{
			#region OnVerbAddRibbonOfficeMenu
			IDesignerHost host = this.GetService(typeof(IDesignerHost)) as IDesignerHost; 
			if(host!=null)
			{
				Type cmBarType = host.GetType("ObroVik.MSO.OBDELIXRibbonOfficeMenu");
				if(cmBarType != null)
				{
					using(DesignerTransaction t = host.CreateTransaction("Creating a new ObroVik.MSO.OBDELIXRibbonOfficeMenu..."))
					{
						IComponent component = host.CreateComponent(cmBarType);
						t.Commit();

						ISelectionService selSvc = this.GetService(typeof(ISelectionService)) as ISelectionService;
						if(selSvc != null)
							selSvc.SetSelectedComponents(new IComponent[]{component});

						this.SetRibbonDefault(component as IADXRibbonComponent, component.Site.Name);
					}
				}
			}
			#endregion
		}

		/// <summary>
		/// Creates an ADXMAPIManager by fixed type name in one transaction and selects it. The verb
		/// array built in Verbs contains no entry for this method.
		/// </summary>
		protected void OnVerbAddMAPIManager(Object sender, EventArgs e)
		{
			#region OnVerbAddMAPIManager
			IDesignerHost host = this.GetService(typeof(IDesignerHost)) as IDesignerHost; 
			if(host!=null)
			{
				Type mgrType = host.GetType("ObroVik.MSO.ADXMAPIManager");
				if(mgrType != null)
				{
					using(DesignerTransaction t = host.CreateTransaction("Creating a new ObroVik.MSO.ADXMAPIManager..."))
					{
						IComponent component = host.CreateComponent(mgrType);
						t.Commit();

						ISelectionService selSvc = this.GetService(typeof(ISelectionService)) as ISelectionService;
						if(selSvc != null)
							selSvc.SetSelectedComponents(new IComponent[]{component});
					}
				}
			}
			#endregion
		}

		/// <summary>
		/// Maps each check-list caption in OnVerbAddEvents to the case number of its switch. Keys
		/// must match those captions exactly: a missing key yields null, and unboxing null to int
		/// throws.
		/// </summary>
		private static readonly Hashtable obdelixEventTypesTable = new Hashtable(22)
			{
				{"Microsoft Outlook Events", 0},
				{"Microsoft Word Events", 1},
				{"Microsoft Excel Events", 2},
				{"Microsoft Project Events", 3},
				{"Microsoft PowerPoint Events", 4},
				{"Microsoft Visio Events", 5},
				{"Microsoft MapPoint Events", 6},
				{"Microsoft Publisher Events", 7},
				{"Microsoft FrontPage Events", 8},
				{"Microsoft Access Events", 9},
				{"Microsoft InfoPath Events", 10}
			};
		
		/// <summary>
		/// Shows a check list of host event components, pre-checked for those already in the
		/// container. On OK, an unchecked item that has an existing component is destroyed, and a
		/// checked item with no component is created with a fixed name; each change is its own
		/// transaction. Matching relies on a component's ClassName equalling the caption. For
		/// example, an existing component with ClassName "Microsoft Word Events" checks item 1, and
		/// unchecking it destroys that component.
		/// </summary>
		private void OnVerbAddEvents(Object sender, EventArgs e)
		{
#region OnVerbAddEvents
			IDesignerHost host = this.GetService(typeof(IDesignerHost)) as IDesignerHost; 
			if(host != null)
			{
				OBDELIXEventsForm form = new OBDELIXEventsForm();
				form.ChkBox.Items.Add("Microsoft Outlook Events", false);
				form.ChkBox.Items.Add("Microsoft Word Events", false);
				form.ChkBox.Items.Add("Microsoft Excel Events", false);
				form.ChkBox.Items.Add("Microsoft Project Events", false);
				form.ChkBox.Items.Add("Microsoft PowerPoint Events", false);
				form.ChkBox.Items.Add("Microsoft Visio Events", false);
                form.ChkBox.Items.Add("Microsoft MapPoint Events", false);
				form.ChkBox.Items.Add("Microsoft Publisher Events", false);
				form.ChkBox.Items.Add("Microsoft FrontPage Events", false);
				form.ChkBox.Items.Add("Microsoft Access Events", false);
                form.ChkBox.Items.Add("Microsoft InfoPath Events", false);

				SortedList list = new SortedList();
				foreach(Component comp in this.instance.Container.Components)
				{
					if(comp is OBDELIXBaseAppEvents)
					{
						// Keyed by ClassName, so when two components share a class name the last
						// one seen is the one kept here.
						list[(comp as OBDELIXBaseAppEvents).ClassName] = comp;
						int index = form.ChkBox.Items.IndexOf((comp as OBDELIXBaseAppEvents).ClassName);
						if(index != -1)
							form.ChkBox.SetItemChecked(index, true);
					}
				}

				if(form.ShowDialog() == DialogResult.OK)
				{
					for(int i = 0; i < form.ChkBox.Items.Count; i++)
					{
						if(!form.ChkBox.GetItemChecked(i))
						{
							if(list[form.ChkBox.Items[i].ToString()]!=null)
							{
								using(DesignerTransaction t = host.CreateTransaction("Removing " + form.ChkBox.Items[i].ToString() + "..."))
								{
									host.DestroyComponent(list[form.ChkBox.Items[i].ToString()] as Component);
									t.Commit();
								}
							}
						}
						else
						{
							if(list[form.ChkBox.Items[i].ToString()] == null)
							{
								Type tp = null;
								string name = string.Empty;
								switch((int)obdelixEventTypesTable[form.ChkBox.Items[i].ToString()])
								{
									case 0:
										tp = typeof(ObroVik.MSO.OBDELIXOutlookAppEvents);
										name = "obdelixOutlookEvents";
										break;
									case 1:
										tp = typeof(ObroVik.MSO.OBDELIXWordAppEvents);
										name = "obdelixWordEvents";
										break;
									case 2:
										tp = typeof(ObroVik.MSO.OBDELIXExcelAppEvents);
										name = "obdelixExcelEvents";
										break;
									case 3:
										tp = typeof(ObroVik.MSO.OBDELIXProjectAppEvents);
										name = "obdelixProjectEvents";
										break;
									case 4:
										tp = typeof(ObroVik.MSO.OBDELIXPowerPointAppEvents);
										name = "obdelixPowerPointEvents";
										break;
                                    case 5:
                                        tp = typeof(ObroVik.MSO.OBDELIXVisioAppEvents);
                                        name = "obdelixVisioEvents";
                                        break;
                                    case 6:
                                        tp = typeof(ObroVik.MSO.OBDELIXMapPointAppEvents);
                                        name = "obdelixMapPointEvents";
                                        break;
                                    case 7:
                                        tp = typeof(ObroVik.MSO.OBDELIXPublisherAppEvents);
                                        name = "obdelixPublisherEvents";
                                        break;
                                    case 8:
                                        tp = typeof(ObroVik.MSO.OBDELIXFrontPageAppEvents);
                                        name = "obdelixFrontPageEvents";
                                        break;
                                    case 9:
                                        tp = typeof(ObroVik.MSO.OBDELIXAccessAppEvents);
                                        name = "obdelixAccessEvents";
                                        break;
                                    case 10:
                                        tp = typeof(ObroVik.MSO.OBDELIXInfoPathAppEvents);
                                        name = "obdelixInfoPathEvents";
                                        break;
								}
								using(DesignerTransaction t = host.CreateTransaction("Creating new " + form.ChkBox.Items[i].ToString() + "..."))
								{
                                    // The new component also passes through ComponentAdding, which
                                    // rejects a second events component with the same ClassName.
                                    host.CreateComponent(tp, name );
									t.Commit();
								}
							}
						}
					}
				}
	
				// The form is disposed only on the normal path; an exception thrown above skips
				// this call.
				form.Dispose();
			}
#endregion
		}

		/// <summary>
		/// Fills column 1 of a host row. It shows "Not Installed" when Globals.IsHostInstalled
		/// reports no host for the id. Otherwise it shows "Default", or the first non-empty version
		/// attribute found on a supportedRuntime or requiredRuntime element in the .config file
		/// next to the host executable. Read errors are ignored, so the text stays "Default" unless
		/// a version was already found.
		/// </summary>
		private OBDELIXListViewItem GetConfiguration(OBDELIXListViewItem item, string id, string configName)
		{
			string _exePath = string.Empty;
			
			if(Globals.IsHostInstalled(id, ref _exePath)) 
			{
				item.SubItems[1].Text = "Default";
				string _configFile = Path.Combine(Path.GetDirectoryName(_exePath), configName);
				if(System.IO.File.Exists(_configFile) == true)
				{
					XmlTextReader xmlReader = null;
					try
					{
						xmlReader = new XmlTextReader(_configFile);
						// No external resources referenced by the file are resolved while it is
						// read.
						xmlReader.XmlResolver = null;
						// MoveToContent stops on the root element and Read steps past it, so the
						// loop below starts with the root's descendants.
						xmlReader.MoveToContent();
						xmlReader.Read();

						while(!xmlReader.EOF)
						{
							xmlReader.Read();
							xmlReader.MoveToContent();
							if(xmlReader.NodeType == XmlNodeType.Element)
							{
								// Element names are compared in upper case through
								// CompareOBDELIXStrings; the first non-empty version on either
								// element wins.
								if(Globals.CompareOBDELIXStrings(xmlReader.Name, "SUPPORTEDRUNTIME") || Globals.CompareOBDELIXStrings(xmlReader.Name, "REQUIREDRUNTIME"))
								{
									string ver = xmlReader["version"];
									if(ver != null && ver != string.Empty)
									{
										item.SubItems[1].Text = ver;
										break;
									}
								}
							}
						}
					}
					catch
					{
					}
					finally
					{
						if(xmlReader!=null)
							xmlReader.Close();
					}
				}
			}
			else
				item.SubItems[1].Text = "Not Installed";

			return item;
		}

		/// <summary>
		/// Writes the version shown in column 1 back to the host's .config file, with "Default"
		/// meaning no pinned runtime. requiredRuntime under startup is always removed. A
		/// non-Default value sets or adds supportedRuntime's version, creating startup when needed.
		/// Default removes supportedRuntime, and the file is written only when something actually
		/// changed. A file without a configuration element, or one that fails to load, is replaced
		/// by a fresh file for a non-Default value, or deleted for Default. Missing files are
		/// created only for non-Default values.
		/// </summary>
		private void SetConfiguration(OBDELIXListViewItem item, string id, string configName)
		{
			string _exePath = string.Empty;
			
			if(Globals.IsHostInstalled(id, ref _exePath)) 
			{
				string _ver = item.SubItems[1].Text;
				string _configFile = Path.Combine(Path.GetDirectoryName(_exePath), configName);
				if(System.IO.File.Exists(_configFile) == true)
				{
					try
					{
						#region
						XmlDocument doc = new XmlDocument();
						XmlTextReader xmlReader = null;

						try
						{
							xmlReader = new XmlTextReader(_configFile);
							xmlReader.XmlResolver = null;
							// The file is read completely and closed before any write, because
							// UpdateConfig reopens the same path for writing.
							doc.Load(xmlReader);
						}
						finally
						{
							if(xmlReader!=null)
								xmlReader.Close();
						}

						XmlNodeList lst = doc.GetElementsByTagName("configuration");
						if(lst.Count > 0)
						{
							XmlNode parent = lst[0];
							// XmlNode's string indexer returns the first child element with
							// exactly that name, or null.
							XmlElement child = parent["startup"];
							if(child != null)
							{
								parent = child;
								child = parent["requiredRuntime"];
								// Remembered so that the Default path can still save when removing
								// requiredRuntime was the only change.
								bool requiredRemoved = child != null;
								if(child != null)
									parent.RemoveChild(child);
								child = parent["supportedRuntime"];
								if(child != null)
								{
									// "Default" in the cell is compared against "DEFAULT" through
									// CompareOBDELIXStrings.
									if(!Globals.CompareOBDELIXStrings(_ver, "DEFAULT"))
									{
										XmlNode xmlAttr = child.Attributes.GetNamedItem("version");
										if(xmlAttr == null)
										{
											xmlAttr = doc.CreateAttribute("version");
											xmlAttr.Value = _ver;
											child.Attributes.Append(xmlAttr as XmlAttribute);
										}
										else
											xmlAttr.Value = _ver;
									}
									else
										parent.RemoveChild(child);
									this.UpdateConfig(_configFile, doc);
								}
								else
								{
									if(!Globals.CompareOBDELIXStrings(_ver, "DEFAULT"))
									{
										XmlNode ch2 = parent.AppendChild(doc.CreateElement("supportedRuntime"));
										XmlAttribute xmlAttr = doc.CreateAttribute("version");
										xmlAttr.Value = _ver;
										ch2.Attributes.Append(xmlAttr);
										this.UpdateConfig(_configFile, doc);
									}
									else if(requiredRemoved)
										this.UpdateConfig(_configFile, doc);
								}
							}
							else
							{
								if(!Globals.CompareOBDELIXStrings(_ver, "DEFAULT"))
								{
									XmlNode ch = parent.AppendChild(doc.CreateElement("startup"));
									ch = ch.AppendChild(doc.CreateElement("supportedRuntime"));
									XmlAttribute xmlAttr = doc.CreateAttribute("version");
									xmlAttr.Value = _ver;
									ch.Attributes.Append(xmlAttr);
									this.UpdateConfig(_configFile, doc);
								}
							}
						}
						else
						{
							if(!Globals.CompareOBDELIXStrings(_ver, "DEFAULT"))
								this.CreateNewConfig(_configFile, _ver);
						}
						#endregion
					}
					catch
					{
						// Any exception while loading or editing falls back to deleting the file
						// for Default, or to overwriting it with a minimal document for a specific
						// version.
						if(Globals.CompareOBDELIXStrings(_ver, "DEFAULT"))
						{
							try
							{
								File.Delete(_configFile);
							}
							catch
							{
							}
						}
						else
							this.CreateNewConfig(_configFile, _ver);
					}
				}
				else if(!Globals.CompareOBDELIXStrings(_ver, "DEFAULT"))
					this.CreateNewConfig(_configFile, _ver);
			}
		}

		/// <summary>
		/// Creates or overwrites cfgFile with an indented UTF-8 document holding configuration,
		/// then startup, then supportedRuntime with the version attribute. Write errors are
		/// ignored, and the writer is closed in every case.
		/// </summary>
		private void CreateNewConfig(string cfgFile, string version)
		{
			XmlTextWriter xmlWriter = null;
			try
			{
				xmlWriter = new XmlTextWriter(cfgFile, System.Text.Encoding.UTF8);
				xmlWriter.Formatting = Formatting.Indented;
				xmlWriter.WriteStartDocument();
				xmlWriter.WriteStartElement("configuration");
				xmlWriter.WriteStartElement("startup");
				xmlWriter.WriteStartElement("supportedRuntime");
				xmlWriter.WriteAttributeString("version", version);
				xmlWriter.WriteEndElement();
				xmlWriter.WriteEndElement();
				xmlWriter.WriteEndElement();
				xmlWriter.Flush();
			}
			catch
			{
			}
			finally
			{
				if(xmlWriter!=null)
					xmlWriter.Close();
			}
		}

		/// <summary>
		/// Overwrites cfgFile with the whole document, indented and UTF-8 encoded. Errors are
		/// ignored, and the writer is closed in every case.
		/// </summary>
		private void UpdateConfig(string cfgFile, XmlDocument doc)
		{
			XmlTextWriter xmlWriter = null;
			try
			{
				xmlWriter = new XmlTextWriter(cfgFile, System.Text.Encoding.UTF8);
				xmlWriter.Formatting = Formatting.Indented;
				doc.WriteTo((XmlWriter)xmlWriter);
				xmlWriter.Flush();
			}
			catch
			{
			}
			finally
			{
				if(xmlWriter!=null)
					xmlWriter.Close();
			}
		}

		/// <summary>
		/// Builds a two-column list, with host name and an editable combo column for the config,
		/// and adds one row per host filled by GetConfiguration. On OK, SetConfiguration rereads
		/// each row's edited cell. Each host's id and config file name appear in both lists and
		/// must stay paired identically, or a row would be written to another host's file.
		/// </summary>
		private void OnVerbHostConfig(Object sender, EventArgs e)
		{
			#region OnVerbHostConfig
			IDesignerHost host = this.GetService(typeof(IDesignerHost)) as IDesignerHost; 
			if(host!=null)
			{
				OBDELIXHostConfigForm formHostConfig = null;
				try
				{
					formHostConfig = new OBDELIXHostConfigForm();

					ObroVik.MSO.OBDELIXListViewColumn col = new ObroVik.MSO.OBDELIXListViewColumn("HostName");
					col.ActivatedEmbeddedType = ObroVik.MSO.OBDELIXListViewActivatedEmbeddedTypes.None;
					col.Text = "Host Name";
					col.Width = 125;
					formHostConfig.HostList.Columns.Add(col);

					col = new ObroVik.MSO.OBDELIXListViewColumn("HostConfig");
					col.ActivatedEmbeddedType = ObroVik.MSO.OBDELIXListViewActivatedEmbeddedTypes.ComboBox;
					col.Text = "Host Config";
					col.TextAlignment = ContentAlignment.MiddleCenter;
					col.Width = 125;
					formHostConfig.HostList.Columns.Add(col);

					OBDELIXListViewItem itemExcel		= this.GetConfiguration(formHostConfig.HostList.Items.Add(" Microsoft Excel"),		"{00020813-0000-0000-C000-000000000046}", "excel.exe.config");
					OBDELIXListViewItem itemWord		= this.GetConfiguration(formHostConfig.HostList.Items.Add(" Microsoft Word"),		"{00020905-0000-0000-C000-000000000046}", "winword.exe.config");
					OBDELIXListViewItem itemOutlook		= this.GetConfiguration(formHostConfig.HostList.Items.Add(" Microsoft Outlook"),	"{00062FFF-0000-0000-C000-000000000046}", "outlook.exe.config");
					OBDELIXListViewItem itemPowerPoint	= this.GetConfiguration(formHostConfig.HostList.Items.Add(" Microsoft PowerPoint"),	"{91493440-5A91-11CF-8700-00AA0060263B}", "powerpnt.exe.config");
					OBDELIXListViewItem itemAccess		= this.GetConfiguration(formHostConfig.HostList.Items.Add(" Microsoft Access"),		"{4AFFC9A0-5F99-101B-AF4E-00AA003F0F07}", "msaccess.exe.config");
					OBDELIXListViewItem itemProject		= this.GetConfiguration(formHostConfig.HostList.Items.Add(" Microsoft Project"),	"{A7107640-94DF-1068-855E-00DD01075445}", "winproj.exe.config");
					OBDELIXListViewItem itemFrontPage	= this.GetConfiguration(formHostConfig.HostList.Items.Add(" Microsoft FrontPage"),	"{3824BCD5-7042-11CE-8E17-0020AF9F9648}", "frontpage.exe.config");
					OBDELIXListViewItem itemMapPoint	= this.GetConfiguration(formHostConfig.HostList.Items.Add(" Microsoft MapPoint"),	"{15A40120-24D2-4FDB-8155-5F65FCE7017F}", "mappoint.exe.config");
					OBDELIXListViewItem itemVisio		= this.GetConfiguration(formHostConfig.HostList.Items.Add(" Microsoft Visio"),		"{00021A98-0000-0000-C000-000000000046}", "visio.exe.config");
					OBDELIXListViewItem itemPublisher	= this.GetConfiguration(formHostConfig.HostList.Items.Add(" Microsoft Publisher"),	"{0002123C-0000-0000-C000-000000000046}", "mspub.exe.config");

					if(formHostConfig.ShowDialog() == DialogResult.OK)
					{
						this.SetConfiguration(itemExcel,		"{00020813-0000-0000-C000-000000000046}", "excel.exe.config");
						this.SetConfiguration(itemWord,			"{00020905-0000-0000-C000-000000000046}", "winword.exe.config");
						this.SetConfiguration(itemOutlook,		"{00062FFF-0000-0000-C000-000000000046}", "outlook.exe.config");
						this.SetConfiguration(itemPowerPoint,	"{91493440-5A91-11CF-8700-00AA0060263B}", "powerpnt.exe.config");
						this.SetConfiguration(itemAccess,		"{4AFFC9A0-5F99-101B-AF4E-00AA003F0F07}", "msaccess.exe.config");
						this.SetConfiguration(itemProject,		"{A7107640-94DF-1068-855E-00DD01075445}", "winproj.exe.config");
						this.SetConfiguration(itemFrontPage,	"{3824BCD5-7042-11CE-8E17-0020AF9F9648}", "frontpage.exe.config");
						this.SetConfiguration(itemMapPoint,		"{15A40120-24D2-4FDB-8155-5F65FCE7017F}", "mappoint.exe.config");
						this.SetConfiguration(itemVisio,		"{00021A98-0000-0000-C000-000000000046}", "visio.exe.config");
						this.SetConfiguration(itemPublisher,	"{0002123C-0000-0000-C000-000000000046}", "mspub.exe.config");
					}
				}
				finally
				{
					if(formHostConfig!=null)
						formHostConfig.Dispose();
				}
			}
			#endregion
		}

		/// <summary>
		/// Creates and releases a new DTTools instance on each call and returns IsRegistered as an
		/// int. OnVerbAbout reads 0 and 1, and the constructor rejects 2.
		/// </summary>
		private int IsRegistered()
		{
			int bRegistered = 0;
			Type objType = Type.GetTypeFromProgID("OBDELIXUtils.DTTools");
			if(objType==null)
				objType = Type.GetTypeFromProgID("ADXVCSUtils.DTTools");
			if(objType==null)
				objType = Type.GetTypeFromProgID("ADXVBUtils.DTTools");
			if(objType==null)
				throw new Exception("Class DTTools is not registered.");
			Object obj = Activator.CreateInstance(objType);
			bRegistered = Convert.ToInt32(obj.GetType().InvokeMember("IsRegistered", BindingFlags.InvokeMethod , null, obj, null));
			Globals.ReleaseComObject(obj);
			obj = null;
			return bRegistered;
		}

		/// <summary>
		/// Collects FULLPATH as the project folder and OUTPUTFILENAME as the file name from the
		/// project properties, then applies the active configuration's OutputPath. A rooted
		/// OutputPath is used as is; a relative one is resolved against the folder. For example,
		/// folder C:\P\, OutputPath bin\Debug\ and file A.dll give C:\P\bin\Debug\A.dll, and
		/// OutputPath D:\out gives D:\out\A.dll. An empty OutputPath leaves folder plus file name.
		/// </summary>
		private string GetPrimaryOutput(IVSProject project, IVSSolutionBuild solutionBuild)
		{
			string _result = string.Empty;
			IVSProperty _prop = null;
			string _path = string.Empty;
			string _fileName = string.Empty;
			for (int j=1; j<=project.Properties.Count; j++)
			{
				_prop = project.Properties.Item(j);
				if(Globals.CompareOBDELIXStrings(_prop.Name, "FULLPATH"))
					_path = (string) _prop.Value;
				else if(Globals.CompareOBDELIXStrings(_prop.Name, "OUTPUTFILENAME"))
					_fileName = (string) _prop.Value;
			}

			_result = Path.Combine(_path, _fileName);
			IVSConfiguration config = project.ConfigurationManager.ActiveConfiguration;
			string _outputPath = Convert.ToString(config.Properties.Item("OutputPath").Value);
			if(_outputPath!=string.Empty)
			{
				if (System.IO.Path.IsPathRooted(_outputPath))
				{
					_result = System.IO.Path.Combine(_outputPath, _fileName);
				}
				else
				{
					_result = System.IO.Path.GetFullPath(System.IO.Path.Combine(_path, _outputPath));
					_result = System.IO.Path.Combine(_result, _fileName);
				}
			}
			return _result;
		}

		/// <summary>
		/// Sets RegisterForComInterop according to mode on every configuration of the active
		/// platform whose name contains the active solution configuration name, for example
		/// "Debug". It then saves the project and builds it. It reads the currentProject field
		/// rather than its parameter, so callers set that field first. The last BuildProject
		/// argument makes the call wait for the build, so the build events fire before this method
		/// returns.
		/// </summary>
		private void VSLangRebuild(IVSProject project, IVSSolutionBuild solutionBuild)
		{
			IVSConfiguration config = null;
			for (int j=1; j<=currentProject.ConfigurationManager.Count; j++)
			{
				config = currentProject.ConfigurationManager.Item(j, currentProject.ConfigurationManager.ActiveConfiguration.PlatformName);
				if(Globals.IndexOfOBDELIXString(config.ConfigurationName, solutionBuild.ActiveConfiguration.Name) >= 0)
				{
					if(mode == OBDELIXMode.Register)
						config.Properties.Item("RegisterForComInterop").Value = true;
					else if(mode == OBDELIXMode.Unregister)
						config.Properties.Item("RegisterForComInterop").Value = false;
				}
			}
			currentProject.Save(currentProject.FullName);
			solutionBuild.BuildProject(solutionBuild.ActiveConfiguration.Name, currentProject.UniqueName, true);
		}
		
		/// <summary>
		/// Order matters: mode is set, build-begin and build-done handlers are attached, the
		/// current project fields and primaryOutput are recorded, and then the blocking rebuild
		/// runs. The handlers therefore observe this state while the build runs. The finally block
		/// detaches them again. The delegates there are newly created, but delegates with the same
		/// target and method compare equal, so the removal matches. Errors are reported through the
		/// module's DoError.
		/// </summary>
		private void OnVerbRegister(Object sender, EventArgs e)
		{
			#region OnVerbRegister
			Object dte = null;
			IVSProject project = null;
			Assembly asm = null;
			IVSSolution solution = null;
			Object events = null;
			IVSSolutionBuild solutionBuild = null;
			
			this.GetDTE();
			if(this.dteObj == null)
				throw new ApplicationException("Error: The active process of Visual Studio is not found.");

			Array activeProjects = this.dteObj.GetType().InvokeMember("ActiveSolutionProjects", BindingFlags.GetProperty, null, this.dteObj, null) as Array;
			if(activeProjects.Length==0)
				return;
			try
			{
				this.mode = OBDELIXMode.Register;
				project = activeProjects.GetValue(0) as IVSProject;
				dte = this.dteObj.GetType().InvokeMember("Events", BindingFlags.GetProperty, null, this.dteObj, null);
				events = dte.GetType().InvokeMember("BuildEvents", BindingFlags.GetProperty, null, dte, null);

				// If this assembly cannot be loaded, the exception reaches the catch, and the
				// finally block skips the handler removal because asm is still null.
				asm = Assembly.Load("EnvDTE, Version=8.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a");
				Type t;
				Delegate d;
				System.Reflection.MethodInfo m;
					
				t = asm.GetType("EnvDTE._dispBuildEvents_OnBuildBeginEventHandler");
				// Binds the EnvDTE build-begin delegate type to this instance's DoBeforeBuild by
				// name, so renaming that method breaks the hookup at run time.
				d = Delegate.CreateDelegate(t, this, "DoBeforeBuild");
				m = events.GetType().GetMethod("add_OnBuildBegin");
				m.Invoke(events, new Object[]{d});

				Type t2;
				Delegate d2;
				System.Reflection.MethodInfo m2;

				t2 = asm.GetType("EnvDTE._dispBuildEvents_OnBuildDoneEventHandler");
				d2 = Delegate.CreateDelegate(t2, this, "DoAfterBuild");
				m2 = events.GetType().GetMethod("add_OnBuildDone");
				m2.Invoke(events, new Object[]{d2});
	
				this.currentProject = project;
				this.currentProjectKind = project.Kind;
				solution = this.dteObj.GetType().InvokeMember("Solution", BindingFlags.GetProperty, null, this.dteObj, null) as IVSSolution;
				solutionBuild = solution.SolutionBuild;
				this.primaryOutput = this.GetPrimaryOutput(this.currentProject, solutionBuild);

				this.VSLangRebuild(this.currentProject, solutionBuild);
			}
			catch(Exception ex)
			{
				this.instance.DoError(this, ex);
			}
			finally
			{
				if(events!=null)
				{
					if(asm!=null)
					{
						Type t2;
						Delegate d2;
						System.Reflection.MethodInfo m2;
						
						t2 = asm.GetType("EnvDTE._dispBuildEvents_OnBuildBeginEventHandler");
						d2 = Delegate.CreateDelegate(t2, this, "DoBeforeBuild");
						m2 = events.GetType().GetMethod("remove_OnBuildBegin");
						m2.Invoke(events, new Object[]{d2});

						Type t3;
						Delegate d3;
						System.Reflection.MethodInfo m3;

						t3 = asm.GetType("EnvDTE._dispBuildEvents_OnBuildDoneEventHandler");
						d3 = Delegate.CreateDelegate(t3, this, "DoAfterBuild");
						m3 = events.GetType().GetMethod("remove_OnBuildDone");
						m3.Invoke(events, new Object[]{d3});
					}
					Globals.ReleaseComObject(events);
				}
				if(solutionBuild!=null)
					Globals.ReleaseComObject(solutionBuild);
				if(solution!=null)
					Globals.ReleaseComObject(solution);
				if(dte!=null)
					Globals.ReleaseComObject(dte);
				if(project!=null)
					Globals.ReleaseComObject(project);
			}
			#endregion
		}

		/// <summary>
		/// Same sequence as OnVerbRegister with mode set to Unregister, so the rebuild turns
		/// RegisterForComInterop off and DoAfterBuild runs the unregister path.
		/// </summary>
		private void OnVerbUnregister(Object sender, EventArgs e)
		{
			#region OnVerbUnregister
			Object dte = null;
			IVSProject project = null;
			Assembly asm = null;
			IVSSolution solution = null;
			Object events = null;
			IVSSolutionBuild solutionBuild = null;

			this.GetDTE();
			if(this.dteObj == null)
				throw new ApplicationException("Error: The active process of Visual Studio is not found.");

			Array activeProjects = this.dteObj.GetType().InvokeMember("ActiveSolutionProjects", BindingFlags.GetProperty, null, this.dteObj, null) as Array;
			if(activeProjects.Length==0)
				return;
			try
			{
				this.mode = OBDELIXMode.Unregister;
				project = activeProjects.GetValue(0) as IVSProject;
				dte = this.dteObj.GetType().InvokeMember("Events", BindingFlags.GetProperty, null, this.dteObj, null);
				events = dte.GetType().InvokeMember("BuildEvents", BindingFlags.GetProperty, null, dte, null);

				asm = Assembly.Load("EnvDTE, Version=8.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a");
				Type t;
				Delegate d;
				System.Reflection.MethodInfo m;
					
				t = asm.GetType("EnvDTE._dispBuildEvents_OnBuildBeginEventHandler");
				d = Delegate.CreateDelegate(t, this, "DoBeforeBuild");
				m = events.GetType().GetMethod("add_OnBuildBegin");
				m.Invoke(events, new Object[]{d});

				Type t2;
				Delegate d2;
				System.Reflection.MethodInfo m2;

				t2 = asm.GetType("EnvDTE._dispBuildEvents_OnBuildDoneEventHandler");
				d2 = Delegate.CreateDelegate(t2, this, "DoAfterBuild");
				m2 = events.GetType().GetMethod("add_OnBuildDone");
				m2.Invoke(events, new Object[]{d2});

				this.currentProject = project;
				this.currentProjectKind = project.Kind;

				solution = this.dteObj.GetType().InvokeMember("Solution", BindingFlags.GetProperty, null, this.dteObj, null) as IVSSolution;
				solutionBuild = solution.SolutionBuild;
				
				this.primaryOutput = this.GetPrimaryOutput(this.currentProject, solutionBuild);

				this.VSLangRebuild(this.currentProject, solutionBuild);
			}
			catch(Exception ex)
			{
				this.instance.DoError(this, ex);
			}
			finally
			{
				if(events!=null)
				{
					if(asm!=null)
					{
						Type t2;
						Delegate d2;
						System.Reflection.MethodInfo m2;
						
						t2 = asm.GetType("EnvDTE._dispBuildEvents_OnBuildBeginEventHandler");
						d2 = Delegate.CreateDelegate(t2, this, "DoBeforeBuild");
						m2 = events.GetType().GetMethod("remove_OnBuildBegin");
						m2.Invoke(events, new Object[]{d2});

						Type t3;
						Delegate d3;
						System.Reflection.MethodInfo m3;

						t3 = asm.GetType("EnvDTE._dispBuildEvents_OnBuildDoneEventHandler");
						d3 = Delegate.CreateDelegate(t3, this, "DoAfterBuild");
						m3 = events.GetType().GetMethod("remove_OnBuildDone");
						m3.Invoke(events, new Object[]{d3});
					}
					Globals.ReleaseComObject(events);
				}
				if(dte!=null)
					Globals.ReleaseComObject(dte);
				if(project!=null)
					Globals.ReleaseComObject(project);
			}
			#endregion
		}
		
		/// <summary>
		/// Runs at build start only while a register or unregister build is pending; it then clears
		/// currentProject so that later build-begin events do nothing. It deletes adxloader.dll and
		/// its manifest from the output folder, then copies fresh ones from the project's Loader
		/// subfolder. For example, output C:\P\bin\Debug\A.dll gets C:\P\bin\Debug\adxloader.dll
		/// from C:\P\Loader\adxloader.dll. If a delete fails, the existing file blocks the copy and
		/// is kept.
		/// </summary>
		public void DoBeforeBuild(vsBuildScope scope, vsBuildAction action)
		{
			#region DoBeforeBuild
			if(this.currentProject!=null)
			{
				IVSSolution solution = this.currentProject.DTE.GetType().InvokeMember("Solution", BindingFlags.GetProperty, null, this.currentProject.DTE, null) as IVSSolution;

				#region try to delete adxloader.dll
				string _dllPath = Path.GetDirectoryName(this.primaryOutput);
				_dllPath = Path.Combine(_dllPath, "adxloader.dll");
				if(System.IO.File.Exists(_dllPath))
				{
					try
					{
						System.IO.File.Delete(_dllPath);
					}
					catch{}
				}

				string _manifestPath = Path.GetDirectoryName(this.primaryOutput);
				_manifestPath = Path.Combine(_manifestPath, "adxloader.dll.manifest");
				if(System.IO.File.Exists(_manifestPath))
				{
					try
					{
						System.IO.File.Delete(_manifestPath);
                    }
					catch{}
				}
				#endregion

				// The configuration name and project folder are captured here because DoAfterBuild
				// passes them to the registration runner after currentProject has been cleared.
				this.currentConfigurationName = solution.SolutionBuild.ActiveConfiguration.Name;
				this.currentProjectFolder = Path.GetDirectoryName(this.currentProject.FullName);
				string _dllSourcePath = Path.Combine(this.currentProjectFolder, @"Loader\adxloader.dll");

				if(System.IO.File.Exists(_dllSourcePath) && !System.IO.File.Exists(_dllPath))
				{
					try
					{
						// The output folder may not exist yet before the first build, so it is
						// created before copying.
						if(!System.IO.Directory.Exists(Path.GetDirectoryName(_dllPath)))
							System.IO.Directory.CreateDirectory(Path.GetDirectoryName(_dllPath));

						System.IO.File.Copy(_dllSourcePath, _dllPath);
					}
					catch{}
				}

				string _manifestSourcePath = Path.Combine(this.currentProjectFolder, @"Loader\adxloader.dll.manifest");
				if(System.IO.File.Exists(_manifestSourcePath) && !System.IO.File.Exists(_manifestPath))
				{
					try
					{
						if(!System.IO.Directory.Exists(Path.GetDirectoryName(_manifestPath)))
							System.IO.Directory.CreateDirectory(Path.GetDirectoryName(_manifestPath));

						System.IO.File.Copy(_manifestSourcePath, _manifestPath);
					}
					catch{}
				}
				
				this.currentProject = null;
			}
			#endregion
		}

		/// <summary>
		/// Acts at build end only when the recorded output file exists. It passes Visual Studio's
		/// main window handle, the mode and the captured project data to
		/// RegistrationRunner.Execute, and reports failures through DoError. The finally block
		/// resets mode and primaryOutput, so only the first build-done event after a verb
		/// registers. If the output file is missing, both values are left set.
		/// </summary>
		private void DoAfterBuild(vsBuildScope scope, vsBuildAction action)
		{
			#region DoAfterBuild
			if(this.primaryOutput!=string.Empty && System.IO.File.Exists(this.primaryOutput))
			{
				try
				{
					Object _mainWindow = dteObj.GetType().InvokeMember("MainWindow", BindingFlags.GetProperty, null, dteObj, null);
					int _hwnd = Convert.ToInt32(_mainWindow.GetType().InvokeMember("HWnd", BindingFlags.GetProperty, null, _mainWindow, null));
					RegistrationRunner.Execute(primaryOutput, mode, this.currentProjectKind, this.currentConfigurationName, this.currentProjectFolder, _hwnd);
				}
				catch(Exception e)
				{
					this.instance.DoError(this, e);
				}
				finally
				{
					this.mode = OBDELIXMode.Unknown;
					this.primaryOutput = string.Empty;
				}
			}
			#endregion
		}

		private void OnVerbPublish(Object sender, EventArgs e)
		{
			
		}
	
		private string BuildFullPath(string fullName)
		{
			string _path = string.Empty;
			fullName = fullName.Replace(" ", string.Empty);
			string[] arr = fullName.Split(new char[]{','});
			_path = Path.GetFullPath(Path.Combine(System.Environment.GetFolderPath(System.Environment.SpecialFolder.System), @"..\assembly\GAC_32"));
			_path = Path.Combine(_path, arr[0]);
			string version = arr[1].Split(new char[]{'='})[1];
			string culture = "__";
			string publicKeyToken = arr[3].Split(new char[]{'='})[1];
			_path = Path.Combine(_path, (version + culture + publicKeyToken));
			_path = Path.Combine(_path, (arr[0] + ".dll"));
			return _path;
		}

		/// <summary>
		/// Returns the folder of the first active project's file, or an empty string when no
		/// project is active. The "not found" exception is thrown inside the try, so it is shown by
		/// the catch's message box rather than propagating.
		/// </summary>
		public string GetProjectFolder()
		{
			#region GetProjectFolder
			try
			{
				this.GetDTE();
				if(this.dteObj == null)
					throw new ApplicationException("Error: The active process of Visual Studio is not found.");

				Object activeProject = null;
				Array activeProjects = this.dteObj.GetType().InvokeMember("ActiveSolutionProjects", BindingFlags.GetProperty, null, this.dteObj, null) as Array;
				if(activeProjects.Length==0)
					return string.Empty;

				activeProject = activeProjects.GetValue(0);
				string _file = Convert.ToString(activeProject.GetType().InvokeMember("FileName", BindingFlags.GetProperty, null, activeProject, null));
				return Path.GetDirectoryName(_file);
			}
			catch(Exception ex)
			{
				MessageBox.Show(ex.Message, ex.Source, MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
			return string.Empty;
			#endregion
		}

		/// <summary>
		/// Handles verbs built from the registry. The verb's text selects a commands entry such as
		/// "FooLib:FooLib.FooControl". FooLib is loaded and added as the project reference
		/// FooLib.dll when no existing reference has that name, and reference failures are ignored.
		/// A FooLib.FooControl instance is created, case-insensitively, only to obtain its Type,
		/// and the host then creates and selects the designer component of that type. Errors are
		/// shown in a message box.
		/// </summary>
		protected void OnVerbCommandsEx(object sender, EventArgs e)
		{
			#region OnVerbCommandsEx
			DesignerVerb dv = sender as DesignerVerb;
			string _value = (string)this.commands[dv.Text];
			if(_value != null && _value != string.Empty)
			{
				IDesignerHost host = this.GetService(typeof(IDesignerHost)) as IDesignerHost;
				if(host != null)
				{
					Object reference = null;
					Object foundReference = null;
					Object prj = null;
					try
					{
						this.GetDTE();
						if(this.dteObj == null)
							throw new ApplicationException("Error: The active process of Visual Studio is not found.");

						Assembly asm = Assembly.Load(_value.Split(':')[0]);
						Array activeProjects = this.dteObj.GetType().InvokeMember("ActiveSolutionProjects", BindingFlags.GetProperty, null, this.dteObj, null) as Array;
						if(activeProjects.Length==0)
							return;

						try
						{
							prj = activeProjects.GetValue(0);
							try
							{
								Object activeProject = prj.GetType().InvokeMember("Object", BindingFlags.GetProperty, null, prj, null);
								Object references = activeProject.GetType().InvokeMember("References", BindingFlags.GetProperty, null, activeProject, null);
								int cnt = Convert.ToInt32(references.GetType().InvokeMember("Count", BindingFlags.GetProperty, null, references, null));
								// The loop keeps the last reference whose name matches the
								// assembly's simple name.
								for (int i=1; i<=cnt; i++)
								{
									reference = references.GetType().InvokeMember("Item", BindingFlags.InvokeMethod, null, references, new Object[] {i});
									string _refName = Convert.ToString(reference.GetType().InvokeMember("Name", BindingFlags.GetProperty, null, reference, null));
									if(Globals.CompareOBDELIXStrings(_refName, asm.GetName().Name))
										foundReference = reference;
								}
								if(foundReference == null)
									foundReference = references.GetType().InvokeMember("Add", BindingFlags.InvokeMethod, null, references, new Object[] {asm.GetName().Name + ".dll"});
							}
							catch
							{
							}

							using (DesignerTransaction t = host.CreateTransaction("Creating a new external component..."))
							{
								object _control = asm.CreateInstance(_value.Split(':')[1], true);
								IComponent component = host.CreateComponent(_control.GetType());

								t.Commit();

								ISelectionService selSvc = this.GetService(typeof(ISelectionService)) as ISelectionService;
								if(selSvc != null)
									selSvc.SetSelectedComponents(new IComponent[]{component});
							}
						}
						finally
						{
							if(prj != null)
								Globals.ReleaseComObject(prj);
						}
					}
					catch(Exception ex)
					{
						MessageBox.Show(ex.Message, ex.Source, MessageBoxButtons.OK, MessageBoxIcon.Error);
					}
				}
			}
			#endregion
		}

		/// <summary>
		/// Sets the status text from IsRegistered: 0 shows "Registered", 1 shows "Trial", and any
		/// other value leaves the form's own default.
		/// </summary>
		protected void OnVerbAbout(Object sender, EventArgs e)
		{
			#region OnVerbAbout
			About about = new About();
			if(about != null)
			{
				int nOtrial = this.IsRegistered();
				if( nOtrial == 0)
					about.Status = "Registered";
				else if (nOtrial == 1)
					about.Status = "Trial";
				about.ShowDialog();
				about.Dispose();
			}
			#endregion
		}

		/// <summary>
		/// Combines the .NET Framework InstallRoot registry value with "v" plus the running CLR's
		/// major, minor and build numbers; for example, runtime 1.2.3 gives
		/// &lt;InstallRoot&gt;\v1.2.3. It returns an empty string on any failure or when the key is
		/// missing.
		/// </summary>
		private string GetFrameworkPath()
		{
			string _strProductPath = string.Empty;
			try
			{
				using(OBDELIXRegistry hkParent = OBDELIXRegistry.LocalMachine.OpenKey(@"Software\Microsoft\.NETFramework", false))
				{
					if(hkParent.CurrentKey != null)
					{
						string _installRoot = (string) hkParent.CurrentKey.GetValue("InstallRoot", "");
						string _v_f_w = "v" + System.Environment.Version.Major.ToString() + "." + System.Environment.Version.Minor.ToString() + "." + System.Environment.Version.Build.ToString();
						_strProductPath = Path.Combine(_installRoot, _v_f_w);
					}
				}
			}
			catch
			{
			}
			return _strProductPath;
		}

		/// <summary>
		/// Validates a pending ProgID or page-type edit before it is applied, and throws to reject
		/// a duplicate. The changing event carries no new value, so the value is taken from the
		/// property's OBDELIXProgIdEditor, or else its OBDELIXForCheckingPurposesConverter, where
		/// the user's input is stored. Comparisons use CompareOBDELIXStrings, so "a.b" collides
		/// with an existing "A.B".
		/// </summary>
		protected virtual void ComponentPropertyChanging(Object sender, ComponentChangingEventArgs e)
		{
			#region ComponentPropertyChanging
			if(e.Member != null)
			{
                if (e.Component is OBDELIXAddinAdditionalModuleItem)
				{
					if(Globals.CompareOBDELIXStrings(e.Member.Name, "ModuleProgID")==true)
					{
						OBDELIXProgIdEditor editor = null; 
						OBDELIXForCheckingPurposesConverter converter = null;
						try
						{
							editor = TypeDescriptor.GetProperties(e.Component)[e.Member.Name].GetEditor(typeof(UITypeEditor)) as OBDELIXProgIdEditor;
							converter = TypeDescriptor.GetProperties(e.Component)[e.Member.Name].Converter as OBDELIXForCheckingPurposesConverter;
							string _progId = string.Empty;
							if(editor != null)
								_progId = editor.NewValue;

							if(_progId == string.Empty && converter != null)
								_progId = converter.NewValue;
							
							// A value equal to the item's current one is not checked, so
							// re-entering an item's own ProgID never counts as a duplicate of
							// itself.
							if(_progId != string.Empty && !Globals.CompareOBDELIXStrings((e.Component as OBDELIXAddinAdditionalModuleItem).ModuleProgID, _progId))
							{
								for(int i = 0; i < this.instance.Modules.Count; i++)
								{
									OBDELIXAddinAdditionalModuleItem item = this.instance.Modules[i];
									if(Globals.CompareOBDELIXStrings(item.ModuleProgID, _progId))
										throw new ApplicationException("An item with the '" + _progId + "' ProgID was already added to the collection.");
								}
							}
						}
						finally
						{
							// Clearing the stored values in the finally block stops a rejected or
							// completed edit from being checked again on the next change.
							if(editor != null)
								editor.NewValue = string.Empty;
							if(converter != null)
								converter.NewValue = string.Empty;
						}
					}
				}
				else if(e.Component is OBDELIXOlFolderPage)
				{
					if(Globals.CompareOBDELIXStrings(e.Member.Name, "PageProgID")==true)
					{
						OBDELIXProgIdEditor editor = null; 
						OBDELIXForCheckingPurposesConverter converter = null;
						try
						{
							editor = TypeDescriptor.GetProperties(e.Component)[e.Member.Name].GetEditor(typeof(UITypeEditor)) as OBDELIXProgIdEditor;
							converter = TypeDescriptor.GetProperties(e.Component)[e.Member.Name].Converter as OBDELIXForCheckingPurposesConverter;
							string _progId = string.Empty;
							if(editor != null)
								_progId = editor.NewValue;

							if(_progId == string.Empty && converter != null)
								_progId = converter.NewValue;
							
							if(_progId != string.Empty && !Globals.CompareOBDELIXStrings((e.Component as OBDELIXOlFolderPage).PageProgID, _progId))
							{
								for(int i = 0; i < this.instance.FolderPages.Count; i++)
								{
									OBDELIXOlFolderPage item = this.instance.FolderPages[i];
									if(Globals.CompareOBDELIXStrings(item.PageProgID, _progId))
										throw new ApplicationException("An item with the '" + _progId + "' ProgID was already added to the collection.");
								}
							}
						}
						finally
						{
							if(editor != null)
								editor.NewValue = string.Empty;
							if(converter != null)
								converter.NewValue = string.Empty;
						}
					}
					else if(Globals.CompareOBDELIXStrings(e.Member.Name, "PageType")==true)
					{
						OBDELIXProgIdEditor editor = null; 
						OBDELIXForCheckingPurposesConverter converter = null;
						try
						{
							editor = TypeDescriptor.GetProperties(e.Component)[e.Member.Name].GetEditor(typeof(UITypeEditor)) as OBDELIXProgIdEditor;
							converter = TypeDescriptor.GetProperties(e.Component)[e.Member.Name].Converter as OBDELIXForCheckingPurposesConverter;
							string _pageType = string.Empty;
							if(editor != null)
								_pageType = editor.NewValue;

							if(_pageType == string.Empty && converter != null)
								_pageType = converter.NewValue;
							
							// Page types must be unique among the module's folder pages, checked
							// in the same way as PageProgID.
							if(_pageType != string.Empty && !Globals.CompareOBDELIXStrings((e.Component as OBDELIXOlFolderPage).PageType, _pageType))
							{
								for(int i = 0; i < this.instance.FolderPages.Count; i++)
								{
									OBDELIXOlFolderPage item = this.instance.FolderPages[i];
									if(Globals.CompareOBDELIXStrings(item.PageType, _pageType))
										throw new ApplicationException("An item with the '" + _pageType + "' type name was already added to the collection.");
								}
							}
						}
						finally
						{
							if(editor != null)
								editor.NewValue = string.Empty;
							if(converter != null)
								converter.NewValue = string.Empty;
						}
					}
				}
			}
			#endregion
		}

		/// <summary>
		/// Reacts after a change. Replacing the module's Images resets the index of each button or
		/// ribbon control that has no list of its own and whose index no longer fits. For example,
		/// a new list of 3 images turns Image 5 into -1 and keeps Image 2. Editing an ImageList
		/// applies the same reset to controls that use it. A ribbon component's Ribbons value is
		/// pushed down to its child controls. A non-zero Tag that already belongs to another ribbon
		/// component is reported and rolled back.
		/// </summary>
		protected virtual void ComponentPropertyChanged(Object sender, ComponentChangedEventArgs e)
		{
			#region ComponentPropertyChanged
			if(e.Member == null)
				return;
			if(this.instance.Equals(e.Component) && Globals.CompareOBDELIXStrings(e.Member.Name, "Images"))
			{
				for(int i = 0; i < this.instance.Container.Components.Count; i++)
				{
					IComponent component = this.instance.Container.Components[i];
					if(component is OBDELIXCommandBarButton)
					{
						if((component as OBDELIXCommandBarButton).ImageList == null)
						{
							if(e.NewValue == null || (component as OBDELIXCommandBarButton).Image >= (e.NewValue as ImageList).Images.Count)
								(component as OBDELIXCommandBarButton).Image = -1;
						}
					}
					else if(component is IADXRibbonComponent)
					{
						if((component as IADXRibbonComponent).ImageList == null)
						{
							if(e.NewValue == null || (component as IADXRibbonComponent).Image >= (e.NewValue as ImageList).Images.Count)
								(component as IADXRibbonComponent).Image = -1;
						}
					}
				}
                // Returns early because the module itself is not an ImageList or a ribbon
                // component, so the branches below would not apply.
                return;
			}
			
			if(e.Component is ImageList)
			{
				for(int i = 0; i < this.instance.Container.Components.Count; i++)
				{
					IComponent component = this.instance.Container.Components[i];
					if(component is OBDELIXCommandBarButton)
					{
						if((component as OBDELIXCommandBarButton).ImageList == null)
						{
							if(e.Component.Equals(this.instance.Images) )
							{
								if((e.Component as ImageList).Images.Count <= (component as OBDELIXCommandBarButton).Image)
									(component as OBDELIXCommandBarButton).Image = -1;
							}
						}
						else if(e.Component.Equals((component as OBDELIXCommandBarButton).ImageList))
						{
							if((component as OBDELIXCommandBarButton).ImageList.Images.Count <= (component as OBDELIXCommandBarButton).Image)
								(component as OBDELIXCommandBarButton).Image = -1;
						}
					}
					else if(component is IADXRibbonComponent)
					{
						if((component as IADXRibbonComponent).ImageList == null)
						{
							if(e.Component.Equals(this.instance.Images) )
							{
								if((e.Component as ImageList).Images.Count <= (component as IADXRibbonComponent).Image)
									(component as IADXRibbonComponent).Image = -1;
							}
						}
						else if(e.Component.Equals((component as IADXRibbonComponent).ImageList))
						{
							if((component as IADXRibbonComponent).ImageList.Images.Count <= (component as IADXRibbonComponent).Image)
								(component as IADXRibbonComponent).Image = -1;
						}
					}
				}
			}
			else if(e.Component is IADXRibbonComponent)
			{
				if(Globals.CompareOBDELIXStrings(e.Member.Name, "Ribbons"))
				{
					// The guard is set before propagating because each child's SetValue raises
					// ComponentChanged again, which would otherwise recurse through this same
					// branch.
					if(!this.locked)
					{
						this.locked = true;
						try
						{
							IADXRibbonComponent ribbonControl = e.Component as IADXRibbonComponent;
							if(ribbonControl.Controls != null)
								this.UpdateRibbonsProperty(ribbonControl.Controls, ribbonControl.Ribbons);
						}
						finally
						{
							this.locked = false;
						}
					}
				}
				else if(Globals.CompareOBDELIXStrings(e.Member.Name, "Tag"))
				{
					if(!this.locked)
					{
						for(int i = 0; i < this.instance.Container.Components.Count; i++)
						{
							// A Tag of 0 is never treated as a duplicate. The cast assumes Tag
							// values arrive boxed as int.
							if(this.instance.Container.Components[i] is IADXRibbonComponent 
								&& !this.instance.Container.Components[i].Equals(e.Component) 
								&& (int)e.NewValue != 0 && (int)e.NewValue == (this.instance.Container.Components[i] as IADXRibbonComponent).Tag)
							{
								// The rollback's own change event finds locked set and is ignored,
								// so it does not trigger a second message.
								this.locked = true;
								try
								{
									MessageBox.Show("The '" + e.NewValue.ToString() + "' tag has already been defined in the module.", "Properties Window", MessageBoxButtons.OK, MessageBoxIcon.Error);
									TypeDescriptor.GetProperties(e.Component)["Tag"].SetValue(e.Component, e.OldValue);
								}
								finally
								{
									this.locked = false;
								}
								break;
							}
						}
					}
				}
			}

			#endregion
		}

		/// <summary>
		/// Shows an exception through the designer's IUIService when one exists. Otherwise it uses
		/// a message box, falling back to the exception's full text when its message is empty.
		/// </summary>
		private void DisplayError(Exception e)
		{
			IUIService uiService = (IUIService) GetService(typeof(IUIService));
			if (uiService != null)
			{
				uiService.ShowError(e);
			}
			else
			{
				string message = e.Message;
				if ((message == null) || (message.Length == 0))
				{
					message = e.ToString();
				}
				MessageBox.Show(message, e.Source, MessageBoxButtons.OK, MessageBoxIcon.Warning);
			}
		}

		/// <summary>
		/// Walks the ribbon control tree depth first, setting Ribbons through the property
		/// descriptor so that each change goes through the designer's change notifications.
		/// </summary>
		private void UpdateRibbonsProperty(OBDELIXRibbonControlCollection collection, OBDELIXRibbons value)
		{
			for(int i = 0; i < collection.Count; i++)
			{
				TypeDescriptor.GetProperties(collection[i])["Ribbons"].SetValue(collection[i], value);
				if(collection[i].AsRibbon.Controls != null)
					this.UpdateRibbonsProperty(collection[i].AsRibbon.Controls, value);
			}
		}

		/// <summary>
		/// On removal of an ImageList, controls with their own list drop it, and controls using the
		/// module list reset their image. The module's Images property is cleared when it refers to
		/// the removed list.
		/// </summary>
		protected virtual void ComponentRemoving(Object sender, ComponentEventArgs e)
		{
			if(e.Component is ImageList)
			{
				for(int i = 0; i < this.instance.Container.Components.Count; i++)
				{
					if(this.instance.Container.Components[i] is OBDELIXCommandBarButton)
					{
						OBDELIXCommandBarButton cmbControl = this.instance.Container.Components[i] as OBDELIXCommandBarButton;
						if(cmbControl.ImageList == null)
						{
							if(e.Component.Equals(this.instance.Images))
							{
								cmbControl.Image = -1;
							}
						}
						else if(e.Component.Equals(cmbControl.ImageList))
							cmbControl.ImageList = null;
					}
					else if(this.instance.Container.Components[i] is OBDELIXCommandBarAdvancedControl)
					{
						// Also done only while an ImageList is being removed: an advanced control
						// whose Control is the removed component loses that reference.
						OBDELIXCommandBarAdvancedControl cmbACControl = this.instance.Container.Components[i] as OBDELIXCommandBarAdvancedControl;
						if(cmbACControl.Control != null && e.Component.Equals(cmbACControl.Control))
							cmbACControl.Control = null;
					}

					if(this.instance.Container.Components[i] is IADXRibbonComponent)
					{
						IADXRibbonComponent ribbonComp = this.instance.Container.Components[i] as IADXRibbonComponent;
						if(ribbonComp.ImageList == null)
						{
							if(e.Component.Equals(this.instance.Images))
							{
								ribbonComp.Image = -1;
							}
						}
						else if(e.Component.Equals(ribbonComp.ImageList))
							ribbonComp.ImageList = null;
					}
				}
			}
			// This check runs for any removed component, so the module's Images is cleared
			// whenever the removed component is that list.
			if(e.Component.Equals(this.instance.Images))
				this.instance.Images = null;
		}

		/// <summary>
		/// Throwing here rejects the add, which runs before the new component joins the container,
		/// so only existing components are counted. The rules are one events component per
		/// ClassName and one control adapter per HostType. The adapter is detected by its ToString
		/// text, and HostType is read by reflection including non-public members. There is also at
		/// most one ribbon component each of XmlType "qat" and "officeMenu"; other ribbon types are
		/// unlimited.
		/// </summary>
		protected virtual void ComponentAdding(Object sender, ComponentEventArgs e)
		{
			#region ComponentAdding
			if(e.Component is OBDELIXBaseAppEvents)
			{
				int n = 0;
				string compType = (e.Component as OBDELIXBaseAppEvents).ClassName;
				for(int i = 0; i < this.instance.Container.Components.Count; i++)
				{
					if(this.instance.Container.Components[i] is OBDELIXBaseAppEvents && 
						Globals.CompareOBDELIXStrings(compType, (this.instance.Container.Components[i] as OBDELIXBaseAppEvents).ClassName))
						n++;
				}
				if(n > 0)
					throw new Exception("This components is already added.");
			}
			else if(Globals.IndexOfOBDELIXString(e.Component.ToString(), "OBDELIXControlAdapter") >= 0)
			{
				int n = 0;
				OBDELIXOfficeHostApp _type = (OBDELIXOfficeHostApp)Convert.ToInt32(e.Component.GetType().InvokeMember("HostType", BindingFlags.GetProperty|BindingFlags.Public|BindingFlags.NonPublic|BindingFlags.Instance, null, e.Component, null));
				
				for(int i = 0; i < this.instance.Container.Components.Count; i++)
				{
					if(Globals.IndexOfOBDELIXString(this.instance.Container.Components[i].ToString(), "OBDELIXControlAdapter") >= 0)
						if(_type == (OBDELIXOfficeHostApp)Convert.ToInt32(this.instance.Container.Components[i].GetType().InvokeMember("HostType", BindingFlags.GetProperty|BindingFlags.Public|BindingFlags.NonPublic|BindingFlags.Instance, null, this.instance.Container.Components[i], null)))
							n++;
				}
				if(n > 0)
					throw new Exception("This type of the host adapters is already added.");
			}
			else if(e.Component is IADXRibbonComponent)
			{
				int n = 0;
				string cType = (e.Component as IADXRibbonComponent).XmlType;
				if(Globals.CompareOBDELIXStrings(cType, "qat") || Globals.CompareOBDELIXStrings(cType, "officeMenu"))
				{
					for(int i = 0; i < this.instance.Container.Components.Count; i++)
					{
						if(this.instance.Container.Components[i] is IADXRibbonComponent && 
							Globals.CompareOBDELIXStrings(cType, (this.instance.Container.Components[i] as IADXRibbonComponent).XmlType))
							n++;
					}
				}
				if(n > 0)
					throw new Exception("This components is already added.");
			}
			#endregion
		}

		/// <summary>
		/// Read and written by code outside this class; this designer only stores the value.
		/// </summary>
		public int EditRibbonControls
		{
			get{return this.editRibbonControls;}
			set{this.editRibbonControls = value;}
		}

		/// <summary>
		/// Keeps identifiers unique after a component is added, for example by paste. A command bar
		/// that repeats another's CommandBarTag gets a new GUID tag, and its CommandBarName is set
		/// to its site name. A command bar control that repeats a ControlTag gets a new GUID tag.
		/// Each check stops at the first duplicate. Ribbon components are given an Id only when
		/// theirs is empty.
		/// </summary>
		protected virtual void ComponentAdded(Object sender, ComponentEventArgs e)
		{
			#region ComponentAdded
			if(e.Component is OBDELIXCommandBar)
			{
				OBDELIXCommandBar cmBar = e.Component as OBDELIXCommandBar;
				string _tag = cmBar.CommandBarTag;
				for(int i = 0; i < this.instance.Container.Components.Count; i++)
				{
					if(this.instance.Container.Components[i] is OBDELIXCommandBar && 
					  !this.instance.Container.Components[i].Equals(cmBar) &&
					   Globals.CompareOBDELIXStrings(_tag, (this.instance.Container.Components[i] as OBDELIXCommandBar).CommandBarTag))
					{
						cmBar.CommandBarTag = Guid.NewGuid().ToString();
						cmBar.CommandBarName = cmBar.Site.Name;
						return;
					}
				}
			}
			else if(e.Component is OBDELIXCommandBarControl)
			{
				OBDELIXCommandBarControl cmBarControl = e.Component as OBDELIXCommandBarControl;
				string _tag = cmBarControl.ControlTag;
				for(int i = 0; i < this.instance.Container.Components.Count; i++)
				{
					if(this.instance.Container.Components[i] is OBDELIXCommandBarControl && 
						!this.instance.Container.Components[i].Equals(cmBarControl) &&
						Globals.CompareOBDELIXStrings(_tag, (this.instance.Container.Components[i] as OBDELIXCommandBarControl).ControlTag))
					{
						cmBarControl.ControlTag = Guid.NewGuid().ToString();
						return;
					}
				}
			}
			else if(e.Component is IADXRibbonComponent)
			{
				IADXRibbonComponent comp = e.Component as IADXRibbonComponent;
				if(comp.Id == string.Empty)
				{
					// An empty ribbon Id becomes the lowercase-prefixed type name plus a GUID with
					// braces and dashes removed. Example: OBDELIXRibbonTab gives
					// "obdelixRibbonTab_" followed by 32 hex characters.
					comp.Id = comp.GetType().Name.Replace("OBDELIX", "obdelix") + "_" + Guid.NewGuid().ToString("B");
					comp.Id = comp.Id.Replace("-", string.Empty);
					comp.Id = comp.Id.Replace("{", string.Empty);
					comp.Id = comp.Id.Replace("}", string.Empty);
				}
			}
			#endregion
		}

		/// <summary>
		/// Detaches the same five handlers that Initialize attached, so the change service keeps no
		/// reference to this designer after disposal.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			#region Dispose
			if(disposing && this.iComponentChangeService!=null)
			{
				iComponentChangeService.ComponentChanged -= new ComponentChangedEventHandler(this.ComponentPropertyChanged);
				iComponentChangeService.ComponentChanging -= new ComponentChangingEventHandler(this.ComponentPropertyChanging);
				iComponentChangeService.ComponentAdding -= new ComponentEventHandler(this.ComponentAdding);
				iComponentChangeService.ComponentAdded -= new ComponentEventHandler(this.ComponentAdded);
				iComponentChangeService.ComponentRemoving -= new ComponentEventHandler(this.ComponentRemoving);
			}

			// The base does nothing for the finalizer; Mono's ComponentDocumentDesigner throws there,
			// which would end the process after a designer stopped at the licence check.
			if(disposing)
				base.Dispose(disposing);
			#endregion
		}

	/// <summary>
	/// Values are compared with integers read from late-bound Access properties, so they must match
	/// the code model's numbering.
	/// </summary>
	private enum vsCMAccess
	{
		vsCMAccessAssemblyOrFamily = 64,
		vsCMAccessDefault = 32,
		vsCMAccessPrivate = 2,
		vsCMAccessProject = 4,
		vsCMAccessProjectOrProtected = 12,
		vsCMAccessProtected = 8,
		vsCMAccessPublic = 1,
		vsCMAccessWithEvents = 128,
	}
	/// <summary>
	/// Values are compared with integers read from late-bound Kind properties in the scan methods.
	/// Only Class, Namespace and VCBase are tested in this file.
	/// </summary>
	private enum vsCMElement
	{
		vsCMElementAssignmentStmt = 16,
		vsCMElementAttribute = 7,
		vsCMElementClass = 1,
		vsCMElementDeclareDecl = 24,
		vsCMElementDefineStmt = 25,
		vsCMElementDelegate = 9,
		vsCMElementEnum = 10,
		vsCMElementEvent = 38,
		vsCMElementEventsDeclaration = 22,
		vsCMElementFunction = 2,
		vsCMElementFunctionInvokeStmt = 14,
		vsCMElementIDLCoClass = 33,
		vsCMElementIDLImport = 31,
		vsCMElementIDLImportLib = 32,
		vsCMElementIDLLibrary = 34,
		vsCMElementImplementsStmt = 18,
		vsCMElementImportStmt = 35,
		vsCMElementIncludeStmt = 27,
		vsCMElementInheritsStmt = 17,
		vsCMElementInterface = 8,
		vsCMElementLocalDeclStmt = 13,
		vsCMElementMacro = 29,
		vsCMElementMap = 30,
		vsCMElementMapEntry = 36,
		vsCMElementModule = 39,
		vsCMElementNamespace = 5,
		vsCMElementOptionStmt = 19,
		vsCMElementOther = 0,
		vsCMElementParameter = 6,
		vsCMElementProperty = 4,
		vsCMElementPropertySetStmt = 15,
		vsCMElementStruct = 11,
		vsCMElementTypeDef = 26,
		vsCMElementUDTDecl = 23,
		vsCMElementUnion = 12,
		vsCMElementUsingStmt = 28,
		vsCMElementVariable = 3,
		vsCMElementVBAttributeGroup = 21,
		vsCMElementVBAttributeStmt = 20,
		vsCMElementVCBase = 37,
	}

	}
	#endregion AddinModuleDesigner
}
