/*
 * Supports design-time editing of an Excel sheet module component by reading the workbook it names
 * through late-bound COM calls. The scan methods fill a ListBox with worksheet names, custom
 * document property names (with their values appended to a parallel list), or the names of
 * embedded OLE controls whose ProgId matches a given control. ComponentPropertyChanging checks a
 * new Document, PropertyId, PropertyValue or Worksheet value against the workbook. Every Excel
 * access follows one pattern: attach to a running Excel or create one, find the workbook among the
 * open ones with FindDocument or else open it, read what is needed, then release each COM object
 * and close or quit only what was opened or started here. The workbook path is read from the
 * inherited ItemFullName after GetFullItemName or the base scan has run, and failures reach the
 * caller as ApplicationException messages.
 */
using System;
using System.Runtime.InteropServices;
using System.Collections;
using System.Reflection;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing.Design;
using System.Windows.Forms;
using System.IO;

namespace ObroVik.MSO
{
  /// <summary>
  /// Designer for OBDELIXExcelSheetModule components. It reads an Excel workbook through late-bound COM
  /// calls to fill list boxes and to check edits to the Document, PropertyId, PropertyValue and
  /// Worksheet properties. Each Excel session it starts is torn down again before the method
  /// returns.
  /// </summary>
  internal class MSFormsExcelDesigner : MSFormsDesigner
  {
    /// <summary>
    /// Set in Initialize. It is null when the designed component is not an OBDELIXExcelSheetModule, and
    /// the scan methods dereference it without a check.
    /// </summary>
    private OBDELIXExcelSheetModule instance = null;
    /// <summary>
    /// Built on the first read of Verbs and returned unchanged on every later read.
    /// </summary>
    private DesignerVerbCollection verbCollection = null;

    public MSFormsExcelDesigner()
      : base()
    {
    }

    /// <summary>
    /// Exposes the designer verbs, creating them once so the same verb objects and handler bindings
    /// are reused.
    /// </summary>
    public override DesignerVerbCollection Verbs
    {
      get
      {
        if (null == verbCollection)
        {
          // Four verbs are registered, each bound to its own OnVerb handler.
          verbCollection = new DesignerVerbCollection(new DesignerVerb[] 
            {
              new DesignerVerb("Add MSForms Control", new EventHandler(OnVerbAddMSFormsControl)),
              new DesignerVerb("Add CommandBar", new EventHandler(OnVerbAddCommandBar)),
              new DesignerVerb("Add Built-in Control", new EventHandler(OnVerbAddBuiltInControl)),
              new DesignerVerb("About...", new EventHandler(OnVerbAbout)),
            });
        }
        return verbCollection;
      }
    }

    /// <summary>
    /// Records the component as an OBDELIXExcelSheetModule before the base designer initializes.
    /// </summary>
    public override void Initialize(IComponent component)
    {
      // The as-cast yields null instead of throwing when the component is some other type.
      this.instance = component as OBDELIXExcelSheetModule;
      base.Initialize(component);
    }

    /// <summary>
    /// Walks a COM collection such as Workbooks and returns the first item whose FullName matches
    /// docFullName under CompareOBDELIXStrings. The caller owns the returned object and must release
    /// it. Items that fail to read are skipped, and every item that is not returned is released.
    /// </summary>
    internal override object FindDocument(object collection, string docFullName)
    {
      // Count is read once up front. These COM collections are 1-based, so the loop runs from 1 to
      // Count, and with a Count of 0 it never runs and the method returns null.
      int loopTo = Convert.ToInt32(collection.GetType().InvokeMember("Count", BindingFlags.GetProperty, null, collection, null));
      for (int i = 1; i <= loopTo; i++)
      {
        object obj = null;
        // The found flag tells the finally block not to release the object being returned, because
        // the finally block still runs after the return inside the try.
        bool found = false;
        try
        {
          // If Item or FullName throws, the empty catch swallows the error and the loop moves on
          // to the next index.
          obj = collection.GetType().InvokeMember("Item", BindingFlags.GetProperty, null, collection, new object[] { i });
          string strDoc = Convert.ToString(obj.GetType().InvokeMember("FullName", BindingFlags.GetProperty, null, obj, null));
          // The first match wins, so a later item with the same FullName is never examined.
          if (Globals.CompareOBDELIXStrings(strDoc, docFullName))
          {
            found = true;
            return obj;
          }
        }
        catch { }
        finally
        {
          // Every item that was read but not returned is released here, including those whose
          // FullName read failed.
          if (null != obj && !found)
          {
            Globals.ReleaseComObject(obj);
          }
        }
      }
      // Null tells callers that the workbook is not open, and they then open it themselves and
      // mark it for closing.
      return null;
    }

    /// <summary>
    /// Lists the Name of each embedded OLE object on the module's worksheet whose ProgId contains
    /// the given control's version-independent ProgID. It needs both a document name and a
    /// worksheet name.
    /// </summary>
    public override void ScanMSFormsControls(ListBox listBox, ADXMSFormsControl control)
    {
      // With no document or no worksheet set, the method returns before touching the list box or
      // starting Excel.
      if (this.instance.GetDocumentName() == string.Empty)
        return;
      if (this.instance.Worksheet == string.Empty)
        return;
      base.ScanMSFormsControls(listBox, control);
      // ItemFullName is read right after the base scan, and an empty value is reported as a
      // missing document.
      if (ItemFullName == string.Empty)
        throw new ApplicationException("Error: The '" + this.instance.GetDocumentName() + "' document is not found.");
      if (!Globals.IsHostAppInstalled(OBDELIXOfficeHostApp.ohaExcel))
        throw new ApplicationException("Error: Microsoft Excel application is not installed.");
      int i, count = 0;
      string itemName;
      bool bNew = true;
      bool bOpen = false;
      object excelApp = null;
      object excelDoc = null;
      object Shape = null;
      object shps = null;
      object books = null;
      object worksheets = null;
      object OLEType = null;
      object ole = null;
      object obj = null;
      object ws = null;
      // The Excel ProgID is taken from the shared ProgID table at the index returned for the Excel
      // host app.
      string progID = Consts.obdelixOfficeProgIDs[Globals.IndexOfApp(OBDELIXOfficeHostApp.ohaExcel)];
      try
      {
        // GetActiveObject throws when no Excel instance is registered as running. The empty catch
        // turns that into null and selects the create branch, so bNew stays true only for an
        // instance started here, and only that instance is told to Quit in the finally block.
        try { excelApp = Marshal.GetActiveObject(progID); }
        catch { }
        if (null != excelApp)
          bNew = false;
        else
        {
          // With throwOnError set to false, this call returns null instead of throwing when the
          // ProgID is not registered.
          Type type = Type.GetTypeFromProgID(progID, false);
          excelApp = Activator.CreateInstance(type);
        }
        try
        {
          books = excelApp.GetType().InvokeMember("Workbooks", BindingFlags.GetProperty, null, excelApp, null);
          // An already open workbook is reused so the user's open copy is not opened a second
          // time. bOpen marks a workbook opened here, and only such a workbook is closed in the
          // finally block.
          excelDoc = FindDocument(books, ItemFullName);
          if (null == excelDoc)
          {
            bOpen = true;
            excelDoc = books.GetType().InvokeMember("Open", BindingFlags.InvokeMethod, null, books, new object[] { ItemFullName });
          }
          worksheets = excelDoc.GetType().InvokeMember("Worksheets", BindingFlags.GetProperty, null, excelDoc, null);
          // The worksheet is fetched by name. Any failure in this block, including a failure to
          // open the workbook, is swallowed and leaves ws null.
          ws = worksheets.GetType().InvokeMember("Item", BindingFlags.GetProperty, null, worksheets, new object[] { this.instance.Worksheet });
        }
        catch { }
        // Every failure of the lookup above ends here as the worksheet-not-found message. The
        // finally block still releases whatever was obtained.
        if (null == ws)
          throw new ApplicationException("Error: The '" + this.instance.Worksheet + "' worksheet is not found.");
        count = 0;
        // Paired with EndUpdate in the outer finally so the list box repaints once, after all
        // items are added.
        listBox.BeginUpdate();
        shps = ws.GetType().InvokeMember("Shapes", BindingFlags.GetProperty, null, ws, null);
        count = Convert.ToInt32(shps.GetType().InvokeMember("Count", BindingFlags.GetProperty, null, shps, null));
        // Shapes are walked by 1-based index from 1 to Count.
        for (i = 1; i <= count ; i++)
        {
          try
          {
            // These are reset on each pass so the inner finally block never releases the previous
            // shape's objects a second time.
            Shape = null;
            OLEType = null;
            itemName = string.Empty;
            try
            {
              // A shape without an OLE format, or one whose ProgId cannot be read, throws here.
              // The catch leaves itemName empty, and the continue below skips the shape while
              // still running the finally block.
              Shape = shps.GetType().InvokeMember("Item", BindingFlags.InvokeMethod, null, shps, new object[] { i });
              OLEType = Shape.GetType().InvokeMember("OLEFormat", BindingFlags.GetProperty, null, Shape, null);
              itemName = Convert.ToString(OLEType.GetType().InvokeMember("ProgId", BindingFlags.GetProperty, null, OLEType, null));
            }
            catch { }
            if (null == itemName || string.Empty == itemName)
              continue;
            // A shape qualifies when IndexOfOBDELIXString finds the control's version-independent
            // ProgID in the shape's ProgId, that is, when the result is not -1.
            if (Globals.IndexOfOBDELIXString(itemName, control.GetVersionIndependentProgID()) != -1)
            {
              obj = null;
              try
              {
                // The name shown is read two levels down, from OLEFormat.Object and then that
                // object's Object. This block has only finally clauses, so an exception here is
                // not caught inside the loop: it ends the scan and reaches the caller after
                // cleanup.
                obj = OLEType.GetType().InvokeMember("Object", BindingFlags.GetProperty, null, OLEType, null);
                if (null != obj)
                {
                  ole = null;
                  try
                  {
                    ole = obj.GetType().InvokeMember("Object", BindingFlags.GetProperty, null, obj, null);
                    itemName = Convert.ToString(ole.GetType().InvokeMember("Name", BindingFlags.GetProperty, null, ole, null));
                    listBox.Items.Add(itemName);
                  }
                  finally
                  {
                    if (null != ole)
                    {
                      Globals.ReleaseComObject(ole);
                    }
                  }
                }
              }
              finally
              {
                if (null != obj)
                {
                  Globals.ReleaseComObject(obj);
                }
              }
            }
          }
          finally
          {
            // The OLE format is released before its parent shape.
            if (null != OLEType)
            {
              Globals.ReleaseComObject(OLEType);
            }
            if (null != Shape)
            {
              Globals.ReleaseComObject(Shape);
            }
          }
        }
      }
      finally
      {
        // Cleanup runs from inner objects to outer ones: shapes, sheet, workbook, collections,
        // then the application. The three Type.Missing arguments leave all of Workbook.Close's
        // optional parameters at their defaults.
        listBox.EndUpdate();
        if (null != shps)
        {
          Globals.ReleaseComObject(shps);
        }
        if (null != ws)
        {
          Globals.ReleaseComObject(ws);
        }
        if (null != excelDoc)
        {
          // Only a workbook opened by this method is closed, so a workbook the user already had
          // open stays open.
          if (bOpen)
            excelDoc.GetType().InvokeMember("Close", BindingFlags.InvokeMethod, null, excelDoc, new object[] { Type.Missing, Type.Missing, Type.Missing });
          Globals.ReleaseComObject(excelDoc);
        }
        if (null != worksheets)
        {
          Globals.ReleaseComObject(worksheets);
        }
        if (null != books)
        {
          Globals.ReleaseComObject(books);
        }
        if (null != excelApp)
        {
          // Quit is sent only to an Excel instance created by this method. A running instance is
          // only released.
          if (bNew) excelApp.GetType().InvokeMember("Quit", BindingFlags.InvokeMethod, null, excelApp, null);
          Globals.ReleaseComObject(excelApp);
        }
      }
    }

    /// <summary>
    /// Appends the name of each custom document property of the workbook to the list box and its
    /// value to values. The two are appended together, which keeps their positions in step.
    /// </summary>
    public override void ScanProperties(ListBox listBox, string documentName, ArrayList values)
    {
      if (documentName == string.Empty)
        return;
      // ItemFullName is read after the base scan, and an empty value stops with a
      // workbook-not-found error.
      base.ScanProperties(listBox, documentName, values);
      if (ItemFullName == string.Empty)
        throw new ApplicationException("Error: The '" + documentName + "' workbook is not found.");
      if (!Globals.IsHostAppInstalled(OBDELIXOfficeHostApp.ohaExcel))
        throw new ApplicationException("Error: Microsoft Excel application is not installed.");
      int i, count = 0;
      string propName;
      object propValue;
      bool bNew = true;
      bool bOpen = false;
      object comObj = null;
      object book = null;
      object bookColl = null;
      object curApp = null;
      object customProps = null;
      string progID = Consts.obdelixOfficeProgIDs[Globals.IndexOfApp(OBDELIXOfficeHostApp.ohaExcel)];
      try
      {
        try { curApp = Marshal.GetActiveObject(progID); }
        catch { }
        if (null != curApp)
          bNew = false;
        else
        {
          Type type = Type.GetTypeFromProgID(progID);
          curApp = Activator.CreateInstance(type);
        }
        count = 0;
        // Any failure while opening the workbook or reading properties is swallowed by the catch
        // below. The list keeps whatever items were added before the failure, and the method
        // returns normally.
        try
        {
          bookColl = curApp.GetType().InvokeMember("Workbooks", BindingFlags.GetProperty, null, curApp, null);
          book = FindDocument(bookColl, ItemFullName);
          if (null == book)
          {
            bOpen = true;
            book = bookColl.GetType().InvokeMember("Open", BindingFlags.InvokeMethod, null, bookColl, new object[] { ItemFullName });
          }
          comObj = book.GetType().InvokeMember("CustomDocumentProperties", BindingFlags.GetProperty, null, book, null);
          count = Convert.ToInt32(comObj.GetType().InvokeMember("Count", BindingFlags.GetProperty, null, comObj, null));
          listBox.BeginUpdate();
          for (i = 1; i <= count; i++)
          {
            propValue = null;
            customProps = null;
            propName = string.Empty;
            try
            {
              // Properties are read by 1-based index from 1 to Count.
              customProps = comObj.GetType().InvokeMember("Item", BindingFlags.GetProperty, null, comObj, new object[] { i });
              propName = Convert.ToString(customProps.GetType().InvokeMember("Name", BindingFlags.GetProperty, null, customProps, null));
              propValue = customProps.GetType().InvokeMember("Value", BindingFlags.GetProperty, null, customProps, null);
              // A property with a null or empty name adds neither a name nor a value, so the two
              // lists stay aligned.
              if (propName != string.Empty && propName != null)
              {
                listBox.Items.Add(propName);
                values.Add(propValue);
              }
            }
            finally
            {
              // Each property object is released on every pass, whether or not it was listed.
              if (null != customProps)
              {
                Globals.ReleaseComObject(customProps);
              }
            }
          }          
        }
        catch { }
      }
      finally
      {
        listBox.EndUpdate();
        if (null != comObj)
        {
          Globals.ReleaseComObject(comObj);
        }
        if (null != book)
        {
          if (bOpen)
            book.GetType().InvokeMember("Close", BindingFlags.InvokeMethod, null, book, new object[] { Type.Missing, Type.Missing, Type.Missing });
          Globals.ReleaseComObject(book);
        }
        if (null != bookColl)
        {
          Globals.ReleaseComObject(bookColl);
        }
        if (null != curApp)
        {
          if (bNew) curApp.GetType().InvokeMember("Quit", BindingFlags.InvokeMethod, null, curApp, null);
          Globals.ReleaseComObject(curApp);
        }
      }
    }

    /// <summary>
    /// Lists the names of the workbook's worksheets and skips any sheet whose name matches
    /// documentName. Unlike the other two scans, it resolves the workbook path itself through
    /// GetDTE and GetFullItemName.
    /// </summary>
    public void ScanWorksheets(ListBox listBox, string documentName)
    {
      if (documentName == string.Empty)
        return;
      // GetDTE must run before DTEObj is checked. A null DTEObj means no Visual Studio process was
      // found.
      this.GetDTE();
      if (null == DTEObj)
        throw new ApplicationException("Error: The active process of Visual Studio is not found.");
      // GetFullItemName sets ItemFullName, which the check below and the Open call both read.
      GetFullItemName(documentName);
      if (ItemFullName == string.Empty)
        throw new ApplicationException("Error: The '" + documentName + "' workbook is not found.");
      if (!Globals.IsHostAppInstalled(OBDELIXOfficeHostApp.ohaExcel))
        throw new ApplicationException("Error: Microsoft Excel application is not installed.");
      int i, count = 0;
      string itemName;
      bool bNew = true;
      bool bOpen = false;
      object curApp = null;
      object excelDoc = null;
      object work = null;
      object books = null;
      object bookColl = null;
      string progID = Consts.obdelixOfficeProgIDs[Globals.IndexOfApp(OBDELIXOfficeHostApp.ohaExcel)];
      try
      {
        try { curApp = Marshal.GetActiveObject(progID); }
        catch { }
        if (null != curApp)
          bNew = false;
        else
        {
          Type type = Type.GetTypeFromProgID(progID);
          curApp = Activator.CreateInstance(type);
        }
        count = 0;
        try
        {
          bookColl = curApp.GetType().InvokeMember("Workbooks", BindingFlags.GetProperty, null, curApp, null);
          excelDoc = FindDocument(bookColl, ItemFullName);
          if (null == excelDoc)
          {
            bOpen = true;
            excelDoc = bookColl.GetType().InvokeMember("Open", BindingFlags.InvokeMethod, null, bookColl, new object[] { this.ItemFullName });
          }
          // The books variable holds the workbook's Worksheets collection, and count is its sheet
          // count.
          books = excelDoc.GetType().InvokeMember("Worksheets", BindingFlags.GetProperty, null, excelDoc, null);
          count = Convert.ToInt32(books.GetType().InvokeMember("Count", BindingFlags.GetProperty, null, books, null));          
        }
        catch { }
        // A count of 0 covers both an empty collection and any failure swallowed above. The return
        // still runs the finally block, which closes and releases whatever was obtained.
        if (count == 0)
          return;
        listBox.BeginUpdate();  
        for (i = 1; i <= count; i++)
        {
          work = null;
          try
          {
            itemName = string.Empty;
            try
            {
              work = books.GetType().InvokeMember("Item", BindingFlags.GetProperty, null, books, new object[] { i });
              itemName = Convert.ToString(work.GetType().InvokeMember("Name", BindingFlags.GetProperty, null, work, null));
              // A sheet whose name equals documentName under CompareOBDELIXStrings is blanked and
              // left out of the list. For example, with documentName "Book1.xls", a sheet named
              // "Book1.xls" is skipped.
              if (Globals.CompareOBDELIXStrings(itemName, documentName))
                itemName = string.Empty;
            }
            catch { }
            // Names that are empty, null, or could not be read are left out.
            if (itemName != null && itemName != string.Empty)
              listBox.Items.Add(itemName);
          }
          finally
          {
            if (null != work)
            {
              Globals.ReleaseComObject(work);
            }
          }
        }
      }
      finally
      {
        listBox.EndUpdate();
        if (null != excelDoc)
        {
          if (bOpen) excelDoc.GetType().InvokeMember("Close", BindingFlags.InvokeMethod, null, excelDoc, new object[] { Type.Missing, Type.Missing, Type.Missing });
          Globals.ReleaseComObject(excelDoc);
        }
        if (null != books)
        {
          Globals.ReleaseComObject(books);
        }
        if (null != bookColl)
        {
          Globals.ReleaseComObject(bookColl);
        }
        if (null != curApp)
        {
          if (bNew)
            curApp.GetType().InvokeMember("Quit", BindingFlags.InvokeMethod, null, curApp, null);
          Globals.ReleaseComObject(curApp);
        }
      }
    }

    /// <summary>
    /// Checks a pending change to one of the module's four workbook-related properties against the
    /// workbook, and throws ApplicationException to report a value that does not fit. The base
    /// handler runs first.
    /// </summary>
    protected override void ComponentPropertyChanging(object sender, ComponentChangingEventArgs e)
    {
      base.ComponentPropertyChanging(sender, e);
      // Only named members of an OBDELIXExcelSheetModule are handled. changingHandled is set
      // before any check, so SetValue calls made below that raise their own changing notifications
      // do not re-enter this block.
      if (!this.changingHandled && null != e.Member && e.Component is OBDELIXExcelSheetModule)
      {
        this.changingHandled = true;
        if (Globals.CompareOBDELIXStrings(e.Member.Name, "Document"))
        {
          bool bReset = false;
          OBDELIXExcelWorkbookNameEditor me = null;
          OBDELIXForCheckingPurposesConverter conv = null;
          try
          {
            // The property's UI editor and type converter are looked up, each cast to its expected
            // type. Each exposes a NewValue that is read here and cleared in the finally block.
            me = TypeDescriptor.GetProperties(e.Component)[e.Member.Name].GetEditor(typeof(UITypeEditor)) as OBDELIXExcelWorkbookNameEditor;
            conv = TypeDescriptor.GetProperties(e.Component)[e.Member.Name].Converter as OBDELIXForCheckingPurposesConverter;
            string newValue = string.Empty;
            // A value supplied through the editor is accepted without checks. The return still
            // runs the finally block, which clears the dependent properties unless the editor
            // reports Created.
            if (null != me && me.NewValue != string.Empty)
            {
              bReset = !me.Created;
              return;
            }
            if (null != conv)
              newValue = conv.NewValue;
            if (newValue != string.Empty)
            {
              // Only the file name is kept. The extension must be .xls or .xlt, matched through
              // CompareOBDELIXStrings. For example, "C:\\a\\Book1.xls" becomes "Book1.xls" and passes.
              newValue = Path.GetFileName(newValue);
              if (!Globals.CompareOBDELIXStrings(Path.GetExtension(newValue), ".XLT") && !Globals.CompareOBDELIXStrings(Path.GetExtension(newValue), ".XLS"))
                throw new ApplicationException("Error: The '" + newValue + "' document doesn't match format of this property.");
              // The workbook path is looked up only when the new name differs from the current
              // Document, so re-entering the same name skips the lookup.
              if (!Globals.CompareOBDELIXStrings(((OBDELIXExcelSheetModule)e.Component).Document, newValue))
              {
                this.GetDTE();
                if (null == DTEObj)
                  throw new ApplicationException("Error: The active process of Visual Studio is not found.");
                GetFullItemName(newValue);
                if (ItemFullName == string.Empty)
                  throw new ApplicationException("Error: The '" + newValue + "' workbook is not found.");
              }
            }
            // Reached only when every check has passed or no new value was given. Any throw above
            // leaves bReset false, so the dependent properties keep their values.
            bReset = true;
          }
          finally
          {
            // PropertyId, PropertyValue and Worksheet are cleared so that none of them still
            // points at the previously selected workbook.
            if (bReset)
            {
              PropertyDescriptor prop;
              prop = TypeDescriptor.GetProperties(e.Component)["PropertyId"];
              // A property the component does not expose is skipped, not treated as an error.
              if (prop != null)
                prop.SetValue(this.instance, string.Empty);
              prop = TypeDescriptor.GetProperties(e.Component)["PropertyValue"];
              if (prop != null)
                prop.SetValue(this.instance, string.Empty);
              prop = TypeDescriptor.GetProperties(e.Component)["Worksheet"];
              if (prop != null)
                prop.SetValue(this.instance, string.Empty);
            }
            // NewValue is cleared on every exit, including exceptions, so the next change starts
            // without a stale value.
            if (null != me) me.NewValue = string.Empty;
            if (null != conv) conv.NewValue = string.Empty;
          }
        }
        else if (Globals.CompareOBDELIXStrings(e.Member.Name, "PropertyId"))
        {
          OBDELIXDocumentPropertiesEditor me = null;
          OBDELIXForCheckingPurposesConverter conv = null;
          try
          {
            // As in the Document branch, the editor and converter are fetched, and their NewValue
            // decides whether the workbook is consulted.
            me = TypeDescriptor.GetProperties(e.Component)[e.Member.Name].GetEditor(typeof(UITypeEditor)) as OBDELIXDocumentPropertiesEditor;
            conv = TypeDescriptor.GetProperties(e.Component)[e.Member.Name].Converter as OBDELIXForCheckingPurposesConverter;
            PropertyDescriptor prop;
            prop = TypeDescriptor.GetProperties(e.Component)["Document"];
            // Document is read through its descriptor. When it is empty, this branch does nothing
            // and the change goes through unchecked.
            string document = Convert.ToString(prop.GetValue(this.instance));
            if (document != string.Empty)
            {
              string newValue = string.Empty;
              // A property picked through the editor is accepted as is and not looked up again.
              if (null != me && me.NewValue != string.Empty)
                return;
              if (null != conv)
                newValue = conv.NewValue;
              if (newValue != string.Empty)
              {
                // The workbook is consulted only when the new id differs from the current
                // PropertyId.
                if (!Globals.CompareOBDELIXStrings(((OBDELIXExcelSheetModule)e.Component).PropertyId, newValue))
                {
                  this.GetDTE();
                  if (null == DTEObj)
                    throw new ApplicationException("Error: The active process of Visual Studio is not found.");
                  GetFullItemName(document);
                  if (ItemFullName == string.Empty)
                    throw new ApplicationException("Error: The '" + document + "' workbook is not found.");
                  if (!Globals.IsHostAppInstalled(OBDELIXOfficeHostApp.ohaExcel))
                    throw new ApplicationException("Error: Microsoft Excel application is not installed.");
                  bool bNew = true;
                  bool bOpen = false;
                  object comObj = null;
                  object book = null;
                  object bookColl = null;
                  object application = null;
                  object customProps = null;
                  string progID = Consts.obdelixOfficeProgIDs[Globals.IndexOfApp(OBDELIXOfficeHostApp.ohaExcel)];
                  try
                  {
                    // Same attach-or-create step as the scans. bNew decides whether Excel is quit
                    // afterward.
                    try { application = Marshal.GetActiveObject(progID); }
                    catch { }
                    if (null != application)
                      bNew = false;
                    else
                    {
                      Type type = Type.GetTypeFromProgID(progID);
                      application = Activator.CreateInstance(type);
                    }
                    try
                    {
                      bookColl = application.GetType().InvokeMember("Workbooks", BindingFlags.GetProperty, null, application, null);
                      book = FindDocument(bookColl, ItemFullName);
                      if (null == book)
                      {
                        bOpen = true;
                        book = bookColl.GetType().InvokeMember("Open", BindingFlags.InvokeMethod, null, bookColl, new object[] { ItemFullName });
                      }
                    }
                    catch (Exception ex)
                    {
                      // A failure to reach or open the workbook is shown in a message box and the
                      // method returns without throwing, so the change proceeds. The return still
                      // runs the finally block below.
                      MessageBox.Show(ex.Message, ex.Source, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                      return;
                    }
                    object value = null;
                    string name = string.Empty;
                    try
                    {
                      comObj = book.GetType().InvokeMember("CustomDocumentProperties", BindingFlags.GetProperty, null, book, null);
                      // The custom property is fetched by name. A missing property makes this
                      // throw, and the swallowed error leaves name empty.
                      customProps = comObj.GetType().InvokeMember("Item", BindingFlags.GetProperty, null, comObj, new object[] { newValue });
                      name = Convert.ToString(customProps.GetType().InvokeMember("Name", BindingFlags.GetProperty, null, customProps, null));
                      value = customProps.GetType().InvokeMember("Value", BindingFlags.GetProperty, null, customProps, null);
                    }
                    catch { }
                    finally
                    {
                      if (null != customProps)
                      {
                        Globals.ReleaseComObject(customProps);
                      }
                      if (null != comObj)
                      {
                        Globals.ReleaseComObject(comObj);
                      }
                    }
                    // When the property exists, PropertyValue is set to its value as text, so a
                    // stored number 42 becomes "42".
                    if (name != string.Empty)
                    {
                      prop = TypeDescriptor.GetProperties(e.Component)["PropertyValue"];
                      prop.SetValue(this.instance, value.ToString());
                    }
                    else
                      throw new ApplicationException("Error: The '" + newValue + "' property is not found.");
                  }
                  finally
                  {
                    if (null != book)
                    {
                      if (bOpen) book.GetType().InvokeMember("Close", BindingFlags.InvokeMethod, null, book, new object[] { Type.Missing, Type.Missing, Type.Missing });
                      Globals.ReleaseComObject(book);
                    }
                    if (null != bookColl)
                    {
                      Globals.ReleaseComObject(bookColl);
                    }
                    if (null != application)
                    {
                      if (bNew) application.GetType().InvokeMember("Quit", BindingFlags.InvokeMethod, null, application, null);
                      Globals.ReleaseComObject(application);
                    }
                  }
                }
              }
              else
              {
                // Clearing the id through the converter also clears PropertyValue.
                prop = TypeDescriptor.GetProperties(e.Component)["PropertyValue"];
                prop.SetValue(this.instance, string.Empty);
              }
            }
          }
          finally
          {
            if (null != me)
              me.NewValue = string.Empty;
            if (null != conv)
              conv.NewValue = string.Empty;
          }
        }
        else if (Globals.CompareOBDELIXStrings(e.Member.Name, "PropertyValue"))
        {
          OBDELIXForCheckingPurposesConverter conv = null;
          try
          {
            // PropertyValue has no editor check, so only the converter's NewValue is consulted.
            conv = TypeDescriptor.GetProperties(e.Component)[e.Member.Name].Converter as OBDELIXForCheckingPurposesConverter;
            PropertyDescriptor prop;
            prop = TypeDescriptor.GetProperties(e.Component)["Document"];
            string document = Convert.ToString(prop.GetValue(this.instance));
            prop = TypeDescriptor.GetProperties(e.Component)["PropertyId"];
            string propId = Convert.ToString(prop.GetValue(this.instance));
            // A value can be checked only when both a workbook and a property id are set.
            // Otherwise the change passes unchecked.
            if (document != string.Empty && propId != string.Empty)
            {
              string newValue = string.Empty;
              if (null != conv)
                newValue = conv.NewValue;
              // An empty value, or one equal to the current PropertyValue, skips the workbook
              // lookup.
              if (newValue != string.Empty && !Globals.CompareOBDELIXStrings(((OBDELIXExcelSheetModule)e.Component).PropertyValue, newValue))
              {
                this.GetDTE();
                if (null == DTEObj)
                  throw new ApplicationException("Error: The active process of Visual Studio is not found.");
                GetFullItemName(document);
                if (ItemFullName == string.Empty)
                  throw new ApplicationException("Error: The '" + document + "' workbook is not found.");
                if (!Globals.IsHostAppInstalled(OBDELIXOfficeHostApp.ohaExcel))
                  throw new ApplicationException("Error: Microsoft Excel application is not installed.");
                bool bNew = true;
                bool bOpen = false;
                object comObj = null;
                object book = null;
                object bookColl = null;
                object application = null;
                object customProps = null;
                string progID = Consts.obdelixOfficeProgIDs[Globals.IndexOfApp(OBDELIXOfficeHostApp.ohaExcel)];
                try
                {
                  try { application = Marshal.GetActiveObject(progID); }
                  catch { }
                  if (null != application)
                    bNew = false;
                  else
                  {
                    Type type = Type.GetTypeFromProgID(progID);
                    application = Activator.CreateInstance(type);
                  }
                  try
                  {
                    bookColl = application.GetType().InvokeMember("Workbooks", BindingFlags.GetProperty, null, application, null);
                    book = FindDocument(bookColl, ItemFullName);
                    if (null == book)
                    {
                      bOpen = true;
                      book = bookColl.GetType().InvokeMember("Open", BindingFlags.InvokeMethod, null, bookColl, new object[] { ItemFullName });
                    }
                  }
                  catch (Exception ex)
                  {
                    MessageBox.Show(ex.Message, ex.Source, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    return;
                  }
                  object value = null;
                  try
                  {
                    comObj = book.GetType().InvokeMember("CustomDocumentProperties", BindingFlags.GetProperty, null, book, null);
                    // The stored value is looked up under the current PropertyId. Any failure
                    // leaves value null.
                    customProps = comObj.GetType().InvokeMember("Item", BindingFlags.GetProperty, null, comObj, new object[] { propId });
                    value = customProps.GetType().InvokeMember("Value", BindingFlags.GetProperty, null, customProps, null);
                  }
                  catch { }
                  finally
                  {
                    if (null != customProps)
                    {
                      Globals.ReleaseComObject(customProps);
                    }
                    if (null != comObj)
                    {
                      Globals.ReleaseComObject(comObj);
                    }
                  }
                  // The typed value must match the workbook's stored value as text under
                  // CompareOBDELIXStrings. A property that is missing or cannot be read is reported as
                  // not found.
                  if (null != value)
                  {
                    if (!Globals.CompareOBDELIXStrings(newValue, value.ToString()))
                      throw new ApplicationException("Error: The '" + newValue + "' value is not correct value for the '" + propId + "' property.");
                  }
                  else
                    throw new ApplicationException("Error: The '" + propId + "' property is not found.");
                }
                finally
                {
                  if (null != book)
                  {
                    if (bOpen) book.GetType().InvokeMember("Close", BindingFlags.InvokeMethod, null, book, new object[] { Type.Missing, Type.Missing, Type.Missing });
                    Globals.ReleaseComObject(book);
                  }
                  if (null != bookColl)
                  {
                    Globals.ReleaseComObject(bookColl);
                  }
                  if (null != application)
                  {
                    if (bNew) application.GetType().InvokeMember("Quit", BindingFlags.InvokeMethod, null, application, null);
                    Globals.ReleaseComObject(application);
                  }
                }
              }
            }
          }
          finally
          {
            if (null != conv)
              conv.NewValue = string.Empty;
          }
        }
        else if (Globals.CompareOBDELIXStrings(e.Member.Name, "Worksheet"))
        {
          OBDELIXExcelWorksheetNameEditor me = null;
          OBDELIXForCheckingPurposesConverter conv = null;
          try
          {
            // The worksheet branch fetches its own editor and converter, and they play the same
            // roles as in the PropertyId branch.
            me = TypeDescriptor.GetProperties(e.Component)[e.Member.Name].GetEditor(typeof(UITypeEditor)) as OBDELIXExcelWorksheetNameEditor;
            conv = TypeDescriptor.GetProperties(e.Component)[e.Member.Name].Converter as OBDELIXForCheckingPurposesConverter;
            PropertyDescriptor prop;
            prop = TypeDescriptor.GetProperties(e.Component)["Document"];
            string document = Convert.ToString(prop.GetValue(this.instance));
            if (document != string.Empty)
            {
              string newValue = string.Empty;
              // A worksheet picked through the editor is accepted without opening the workbook.
              if (null != me && me.NewValue != string.Empty)
                return;
              if (null != conv)
                newValue = conv.NewValue;
              if (newValue != string.Empty)
              {
                // The workbook is opened only when the typed sheet name differs from the current
                // Worksheet.
                if (!Globals.CompareOBDELIXStrings(((OBDELIXExcelSheetModule)e.Component).Worksheet, newValue))
                {
                  this.GetDTE();
                  if (null == DTEObj)
                    throw new ApplicationException("Error: The active process of Visual Studio is not found.");
                  GetFullItemName(document);
                  if (ItemFullName == string.Empty)
                    throw new ApplicationException("Error: The '" + document + "' workbook is not found.");
                  if (!Globals.IsHostAppInstalled(OBDELIXOfficeHostApp.ohaExcel))
                    throw new ApplicationException("Error: Microsoft Excel application is not installed.");
                  bool bNew = true;
                  bool bOpen = false;
                  object worksheets = null;
                  object book = null;
                  object bookColl = null;
                  object application = null;
                  object customProps = null;
                  string progID = Consts.obdelixOfficeProgIDs[Globals.IndexOfApp(OBDELIXOfficeHostApp.ohaExcel)];
                  try
                  {
                    try { application = Marshal.GetActiveObject(progID); }
                    catch { }
                    if (null != application)
                      bNew = false;
                    else
                    {
                      Type type = Type.GetTypeFromProgID(progID);
                      application = Activator.CreateInstance(type);
                    }
                    try
                    {
                      bookColl = application.GetType().InvokeMember("Workbooks", BindingFlags.GetProperty, null, application, null);
                      book = FindDocument(bookColl, ItemFullName);
                      if (null == book)
                      {
                        bOpen = true;
                        book = bookColl.GetType().InvokeMember("Open", BindingFlags.InvokeMethod, null, bookColl, new object[] { ItemFullName });
                      }
                      worksheets = book.GetType().InvokeMember("Worksheets", BindingFlags.GetProperty, null, book, null);
                    }
                    catch (Exception ex)
                    {
                      MessageBox.Show(ex.Message, ex.Source, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                      return;
                    }
                    string itemName = string.Empty;
                    try
                    {
                      // The sheet is fetched by name, and its Name is then read back. If the
                      // lookup throws, itemName stays empty and the comparison below fails.
                      customProps = worksheets.GetType().InvokeMember("Item", BindingFlags.GetProperty, null, worksheets, new object[] { newValue });
                      itemName = Convert.ToString(customProps.GetType().InvokeMember("Name", BindingFlags.GetProperty, null, customProps, null));
                    }
                    catch { }
                    finally
                    {
                      if (null != customProps)
                      {
                        Globals.ReleaseComObject(customProps);
                      }
                    }
                    // A typed name passes only when it matches the sheet's actual name under
                    // CompareOBDELIXStrings. For example, "Sheet1" passes when a sheet named
                    // "Sheet1" exists.
                    if (!Globals.CompareOBDELIXStrings(itemName, newValue))
                      throw new ApplicationException("Error: The '" + newValue + "' worksheet is not found.");
                  }
                  finally
                  {
                    // The Worksheets collection is released before its workbook is closed and
                    // released.
                    if (null != worksheets)
                    {
                      Globals.ReleaseComObject(worksheets);
                    }
                    if (null != book)
                    {
                      if (bOpen) book.GetType().InvokeMember("Close", BindingFlags.InvokeMethod, null, book, new object[] { Type.Missing, Type.Missing, Type.Missing });
                      Globals.ReleaseComObject(book);
                    }
                    if (null != bookColl)
                    {
                      Globals.ReleaseComObject(bookColl);
                    }
                    if (null != application)
                    {
                      if (bNew) application.GetType().InvokeMember("Quit", BindingFlags.InvokeMethod, null, application, null);
                      Globals.ReleaseComObject(application);
                    }
                  }
                }
              }
              else
              {
                // An empty worksheet value from the converter clears PropertyValue.
                prop = TypeDescriptor.GetProperties(e.Component)["PropertyValue"];
                prop.SetValue(this.instance, string.Empty);
              }
            }
          }
          finally
          {
            // Both NewValue holders are cleared on every exit, including thrown errors and early
            // returns.
            if (null != me)
              me.NewValue = string.Empty;
            if (null != conv)
              conv.NewValue = string.Empty;
          }
        }
      }
    }
  }
}
