/*
 * Attaches a command bar described by an OBDELIXCommandBar to the host's command bars and then
 * adds its controls through InternalAddControl. The bar is first looked up by its current name. If
 * that fails, it is looked up by the previous name stored under the per-user registry key for its
 * CommandBarTag, and only then created with icmdBars.Add. For built-in bars, controls are moved
 * over from a bar under the old name, and the current name is written back to the registry. After
 * a rename, the CommandBarName values stored under the Controls key are rewritten, so later
 * lookups match the new name.
 */
#pragma warning disable 649
using System;
using System.Runtime.InteropServices;
using System.ComponentModel;
using Microsoft.Win32;
using System.Drawing.Design;
using Extensibility;
using System.Resources;
using System.Reflection;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.ComponentModel.Design;
using System.CodeDom.Compiler;
using System.Configuration.Install;

namespace ObroVik.MSO
{
  /// <summary>
  /// This class represents the add-in COM server.  This component should be added to every project.   
  /// </summary>
  public partial class OBDELIXAddinModule : System.ComponentModel.Component, Extensibility.IDTExtensibility2, ICustomTaskPaneConsumer, IRibbonExtensibility, IFormRegionStartup, System.Runtime.InteropServices.UCOMIConnectionPointContainer, System.Runtime.InteropServices.UCOMIEnumConnectionPoints
  {
    // 2003-11-01
    private void InternalAddCmdBar(OBDELIXCommandBar commandBar, bool checkRegistry)
    {
      // Only an empty name is rejected here; a null name passes this check.
      if (commandBar.CommandBarName == string.Empty)
        throw new Exception("Can't add a Command Bar. You should set CommandBarName property.");
      if (this.applicationType == OBDELIXOfficeHostApp.ohaMapPoint)		// 2003-11-11
        throw new Exception("Can't add a control to MS MapPoint.");
      // Becomes true only when a new bar is created under ohaAccess, and it is then passed to
      // SetProperties and to every InternalAddControl call.
      bool hookupAccessControls = false;
      try
      {
        bool isCommandBarExist = false;
        commandBar.AddinModule = this;
        // Starts as the current name, so a missing registry value counts as "not renamed" in the
        // comparisons below.
        string oldName = commandBar.CommandBarName;
        commandBar.CommandBarObj = FindCommandBarObj(commandBar.CommandBarName);
        if (commandBar.CommandBarObj == null)
        {
          try
          {
            using (OBDELIXRegistry regKey = OBDELIXRegistry.CurrentUser.OpenKey(GetRegKey(this.applicationType, this.progID) + @"\CommandBars\" + commandBar.CommandBarTag, false))
            {
              if (regKey.CurrentKey != null)
              {
                // The key's default value holds the name last recorded for this tag, and it falls
                // back to the current name.
                oldName = (string)regKey.CurrentKey.GetValue("", commandBar.CommandBarName);
                if (oldName != commandBar.CommandBarName)
                {
                  // After the lookup by the old name, the current name is reassigned and the local
                  // name copied from it. isCommandBarExist then makes the Controls registry
                  // entries be rewritten from the old name to the new one.
                  string tempName = commandBar.CommandBarName;
                  commandBar.CommandBarObj = FindCommandBarObj(oldName);
                  if (commandBar.CommandBarObj != null)
                  {
                    commandBar.CommandBarName = tempName;
                    commandBar.CommandBarNameLocal = commandBar.CommandBarName;
                    isCommandBarExist = true;
                  }
                }
                else
                {
                  // When the recorded name equals the current name but no bar was found, the
                  // method returns without creating the bar or adding controls. The exceptions are
                  // ohaAccess, and ohaPublisher unless InPublisherPresent is 0; an absent value
                  // defaults to 1 and creation continues.
                  if (this.applicationType == OBDELIXOfficeHostApp.ohaPublisher)
                  {
                    // A non-integer value throws here, and the empty catch below then lets
                    // creation go ahead.
                    if ((int)regKey.CurrentKey.GetValue("InPublisherPresent", 1) == 0)
                      return;
                  }
                  else if (this.applicationType != OBDELIXOfficeHostApp.ohaAccess)
                    return;
                }
              }
            }
          }
          catch
          {
          }
          if (isCommandBarExist == false)
          {
            try
            {
              // If Add fails, the method returns silently and no controls are added.
              commandBar.CommandBarObj = icmdBars.Add(commandBar.CommandBarName, commandBar.Position, Type.Missing, commandBar.Temporary);
            }
            catch
            {
              return;
            }
            commandBar.CommandBarNameLocal = commandBar.CommandBarName;
            if (this.applicationType == OBDELIXOfficeHostApp.ohaWord && !this.IsRibbonPresent)
            {
                // Copies the new bar from its Context template into the Normal template, deletes
                // it from the Context template, and sets that template's Saved flag back to true.
                // Failures are ignored.
                if (this.insureCommandBarsSaved)
                {
                    object normalTemplate = this.applicationObject.GetType().InvokeMember("NormalTemplate", BindingFlags.GetProperty, null, this.applicationObject, null);
                    if (normalTemplate != null)
                    {
                        string curContextNormal = Convert.ToString(normalTemplate.GetType().InvokeMember("FullName", BindingFlags.GetProperty, null, normalTemplate, null));
                        if (commandBar.Context != curContextNormal)
                        {
                            string contextQuoted = commandBar.Context;
                            try
                            {
                                object curTemplate;
                                this.applicationObject.GetType().InvokeMember("OrganizerCopy", BindingFlags.InvokeMethod, null, this.applicationObject, new object[] { contextQuoted, curContextNormal, commandBar.CommandBarName, 2 });		// wdCommandBar = 2
                                this.applicationObject.GetType().InvokeMember("OrganizerDelete", BindingFlags.InvokeMethod, null, this.applicationObject, new object[] { contextQuoted, commandBar.CommandBarName, 2 });
                                // The template object is released after use because it is a
                                // separately obtained COM reference.
                                curTemplate = this.FindWordTemplate(contextQuoted);
                                if (curTemplate != null)
                                {
                                    curTemplate.GetType().InvokeMember("Saved", BindingFlags.SetProperty, null, curTemplate, new object[] { true });
                                    Globals.ReleaseComObject(curTemplate);
                                }
                            }
                            catch
                            {
                            }
                        }
                    }
                }
            }
            else if (this.applicationType == OBDELIXOfficeHostApp.ohaAccess)
              hookupAccessControls = true;
          }
        }
        if (commandBar.CommandBarObj != null)
        {
          // Non-built-in bars have their properties applied from the registry root. Built-in bars
          // instead go through rename handling.
          if (commandBar.BuiltIn == false)
            commandBar.SetProperties(GetRegKey(this.applicationType, this.progID),hookupAccessControls);
          else
          {
            try
            {
              using (OBDELIXRegistry regKey = OBDELIXRegistry.CurrentUser.CreateKey(GetRegKey(this.applicationType, this.progID) + @"\CommandBars\" + commandBar.CommandBarTag))
              {
                if (regKey.CurrentKey != null)
                {
                  oldName = (string)regKey.CurrentKey.GetValue("", commandBar.CommandBarName);
                  if (oldName != commandBar.CommandBarName)
                  {
                    ICommandBar cmdBar = commandBar.CommandBarObj as ICommandBar;
                    ICommandBar oldCmdBar = this.FindCommandBarObj(oldName) as ICommandBar;
                    if (oldCmdBar != null) 
                    {
                      // k counts the visible controls already on the current bar, using 1-based
                      // Controls indexing. An exception stops the count part way.
                      int k = 0;
                      try
                      {
                        for (int j = 1; j <= cmdBar.Controls.Count; j++)
                        {
                          if (cmdBar.Controls[j].Visible)
                            k++;
                        }
                      }
                      catch
                      {
                      }
                      int delta = 0;
                      ICommandBarControl cmdCtrl = null;
                      for (int index = 0; index < commandBar.Controls.Count; index++)
                      {
                        cmdCtrl = this.FindControlObj(oldCmdBar, commandBar.Controls[index]._ControlType, commandBar.Controls[index]._ControlTag) as ICommandBarControl;
                        // Only controls with _Id equal to 1 that are found on the old bar are
                        // moved.
                        if (cmdCtrl != null && commandBar.Controls[index]._Id == 1)
                        {
                          delta = GetControlPosition(oldCmdBar, commandBar.Controls[index]);
                          // A position of 0 passes Type.Missing to Move; other positions are
                          // capped at k + 1. Example: with k = 3, delta 7 becomes 4 and delta 2
                          // stays 2. Each visible moved control then raises k.
                          cmdCtrl.Move(cmdBar, delta == 0 ? Type.Missing : delta > k + 1 ? k + 1 : delta);
                          if (commandBar.Controls[index].Visible)
                            k++;
                        }
                      }
                    }
                    isCommandBarExist = true;
                  }
                  // Records the current name under the tag, so the next run can detect a rename.
                  regKey.CurrentKey.SetValue("", commandBar.CommandBarName);
                }
              }
            }
            catch
            {
            }
          }
          if (isCommandBarExist)
          {
            try
            {
              using (OBDELIXRegistry regKey = OBDELIXRegistry.CurrentUser.OpenKey(this.GetRegKey(this.applicationType, this.progID) + @"\Controls", true))
              {
                if (regKey.CurrentKey != null)
                {
                  // Each control subkey whose CommandBarName equals the old name is repointed to
                  // the current name. For example, "Tools" becomes "MyTools" when the bar was
                  // renamed from Tools.
                  string[] subKeyNames = regKey.CurrentKey.GetSubKeyNames();
                  for (int i = 0; i < subKeyNames.Length; i++)
                  {
                    using (OBDELIXRegistry subKey = OBDELIXRegistry.OpenSubKey(regKey, subKeyNames[i], true))
                    {
                      if (subKey.CurrentKey != null)
                      {
                        string commandBarName = (string)subKey.CurrentKey.GetValue("CommandBarName", string.Empty);
                        if (commandBarName == oldName)
                          subKey.CurrentKey.SetValue("CommandBarName", commandBar.CommandBarName);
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
        }
      }
      catch(Exception exception)
      {				
        // Errors escaping the main block go to DoError, and execution then continues to the
        // control loop below.
        DoError(this,exception);
      }
      // Controls are added whenever a bar object is set, even after DoError, but never after the
      // early returns above.
      if (commandBar.CommandBarObj != null)
      {
        for (int index = 0; index < commandBar.Controls.Count; index++)
          InternalAddControl(commandBar.Controls[index], commandBar, null, checkRegistry, hookupAccessControls);
      }
    }
  }
}
