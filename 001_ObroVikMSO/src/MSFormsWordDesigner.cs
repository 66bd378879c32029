/*
 * Gives the designer of an OBDELIXWordDocumentModule its Word-side behaviour: a fixed set of
 * designer verbs, and list-box scans of the form controls embedded in the chosen document and of
 * its custom document properties. It also validates a pending change to the Document, PropertyId
 * or PropertyValue property. Each scan or check first resolves the document's full path through
 * base members such as ItemFullName, GetFullItemName and GetDTE. It then attaches to a running
 * Word or starts one by ProgID, and reuses an already open document through FindDocument or opens
 * the file. In a finally block it closes what it opened, quits a Word it started and releases
 * every COM reference it took.
 */
using System;
using System.Drawing.Design;
using System.Reflection;
using System.Windows.Forms;
using System.Collections;
using System.ComponentModel.Design;
using System.ComponentModel;
using System.Runtime.InteropServices;
using Extensibility;
using System.IO;

namespace ObroVik.MSO
{
    /// <summary>
    /// Word-specific designer for OBDELIXWordDocumentModule: its verbs add controls and command bars,
    /// and its checks open the chosen Word document through late-bound COM automation.
    /// </summary>
    internal class MSFormsWordDesigner : MSFormsDesigner
    {
        /// <summary>
        /// Typed view of the designed component, set in Initialize. The scans read the document
        /// name through it, and the property checks read and write the module's properties through
        /// their descriptors with it as the target.
        /// </summary>
        private OBDELIXWordDocumentModule instance = null;

        private DesignerVerbCollection verbCollection = null;

        public MSFormsWordDesigner() : base()
        {
        }

        public override DesignerVerbCollection Verbs
        {
            get
            {
                // Built on first read and cached, so every later read returns the same collection
                // holding these four verbs in this order, each bound to a handler on this designer
                // instance.
                if (verbCollection == null)
                {
                    verbCollection = new DesignerVerbCollection(new DesignerVerb[] {
                        new DesignerVerb("Add MSForms Control", new EventHandler(OnVerbAddMSFormsControl)),
                        new DesignerVerb("Add CommandBar", new EventHandler(OnVerbAddCommandBar)),
                        new DesignerVerb("Add Built-in Control", new EventHandler(OnVerbAddBuiltInControl)),
                        new DesignerVerb("About...", new EventHandler(OnVerbAbout))});
                }

                return verbCollection;
            }
        }

        public override void Initialize(IComponent component)
        {
            // instance stays null when the component is not an OBDELIXWordDocumentModule, and the
            // methods below use it without checking.
            instance = component as OBDELIXWordDocumentModule;

            base.Initialize (component);
        }

        /// <summary>
        /// Walks a Word Documents collection through late binding and returns the document whose
        /// FullName matches docFullName under Globals.CompareOBDELIXStrings, or null when none matches.
        /// The caller owns the returned COM reference and must release it.
        /// </summary>
        internal override object FindDocument(object collection, string docFullName)
        {
            int count = 0;
            object tObject = null;
            // isRealEx marks the one item being returned. The finally block below also runs when
            // the match returns, and this flag stops it from releasing the reference handed to the
            // caller.
            bool isRealEx = false;

            string tName = string.Empty;

            // Count and Item are reached through InvokeMember because the collection is a
            // late-bound COM object. Word collections are 1-based, so the loop runs from 1 to
            // Count inclusive, and an empty collection skips the loop and returns null.
            count = Convert.ToInt32(collection.GetType().InvokeMember(
                "Count",
                BindingFlags.GetProperty,
                null,
                collection,
                null));

            for (int i = 1; i <= count; i++)
            {
                tObject = null;

                // Any failure while reading an item or its FullName is swallowed and that item is
                // skipped; the finally still releases whatever was fetched. For example, with
                // three open documents and a match at position 2, item 1 is released, item 2 is
                // returned unreleased, and item 3 is never fetched.
                try
                {
                    tObject = collection.GetType().InvokeMember(
                        "Item",
                        BindingFlags.InvokeMethod,
                        null,
                        collection,
                        new Object[] { i });

                    tName = Convert.ToString(tObject.GetType().InvokeMember(
                        "FullName",
                        BindingFlags.GetProperty,
                        null,
                        tObject,
                        null));

                    if (Globals.CompareOBDELIXStrings(tName, docFullName))
                    {
                        isRealEx = true;
                        return tObject;
                    }
                }
                catch
                {
                }
                finally
                {
                    if ((tObject != null) && (!isRealEx))
                    {
                        Globals.ReleaseComObject(tObject);
                    }
                }
            }

            return null;
        }

        /// <summary>
        /// Fills listBox with the Name of every inline shape in the module's Word document whose
        /// OLE ProgID matches control's version-independent ProgID. A document this method opened
        /// is closed and a Word it started is quit. An empty document name returns before the list
        /// box is touched.
        /// </summary>
        public override void ScanMSFormsControls(ListBox listBox, ADXMSFormsControl control)
        {
            int i = 0;
            int count = 0;

            string tName = string.Empty;
            string controlName = string.Empty;

            object curObject = null;
            object shapeObject = null;
            object docObject = null;
            object itemObject = null;
            object shapesObject = null;
            object oleObject = null;
            object olformatObject = null;

            if (instance.GetDocumentName() == string.Empty)
            {
                return;
            }

            // The base scan runs first and ItemFullName is read only after it. An empty path at
            // this point is reported as the document not being found.
            base.ScanMSFormsControls(listBox, control);

            if (ItemFullName == string.Empty)
            {
                throw new ApplicationException("Error: The '" + instance.GetDocumentName() + "' document is not found.");
            }

            if (! Globals.IsHostAppInstalled(OBDELIXOfficeHostApp.ohaWord))
            {
                throw new ApplicationException("Error: Microsoft Word application is not installed.");
            }

            bool fMANative = true;
            bool isDocOpened = false;
            // The Word ProgID comes from Consts.obdelixOfficeProgIDs at the position
            // Globals.IndexOfApp gives for ohaWord; every scan and check below repeats this
            // lookup.
            string tString = Consts.obdelixOfficeProgIDs[(int)Globals.IndexOfApp(OBDELIXOfficeHostApp.ohaWord)];

            try
            {
                // GetActiveObject attaches to an already running Word and throws when none is
                // registered. That throw is swallowed so the code falls through to starting a new
                // instance from the same ProgID.
                try
                {
                    curObject = Marshal.GetActiveObject(tString);
                }
                catch
                {
                }

                // fMANative stays true only when this method created Word, and only then does the
                // finally block call Quit. A Word the user already had running is released but
                // left running.
                if (curObject != null)
                {
                    fMANative = false;
                }
                else
                {
                    Type tObj = Type.GetTypeFromProgID(tString);
                    curObject = Activator.CreateInstance(tObj);
                }

                try 
                {
                    docObject = curObject.GetType().InvokeMember(
                        "Documents",
                        BindingFlags.GetProperty,
                        null,
                        curObject,
                        null);

                    // An already open copy of the document is reused through FindDocument. Only
                    // when none matches is the file opened, and isDocOpened records that so the
                    // finally block closes just the document this method opened.
                    itemObject = FindDocument(docObject, ItemFullName);

                    if (itemObject == null)
                    {
                        isDocOpened = true;

                        itemObject = docObject.GetType().InvokeMember(
                            "Open",
                            BindingFlags.InvokeMethod,
                            null,
                            docObject,
                            new Object[] { ItemFullName });
                    }
                }
                catch
                {
                }

                // Errors from Documents, FindDocument and Open are swallowed above, so a null
                // itemObject here is the only sign that the document could not be reached. The
                // throw still passes through the outer finally block, which releases Word.
                if (itemObject == null)
                {
                    throw new ApplicationException("Error: The '" + instance.Document + "' document is not found.");
                }

                i = 0;
                count = 0;

                // Repainting of the list box is suspended while names are added; the outer finally
                // block calls EndUpdate on every exit.
                listBox.BeginUpdate();

                // InlineShapes holds the shapes placed in the document's text flow, and the loop
                // walks them by position from 1 to Count.
                shapesObject = itemObject.GetType().InvokeMember(
                    "InlineShapes",
                    BindingFlags.GetProperty,
                    null,
                    itemObject,
                    null);

                count = Convert.ToInt32(shapesObject.GetType().InvokeMember(
                    "Count",
                    BindingFlags.GetProperty,
                    null,
                    shapesObject,
                    null));

                for (i = 1; i <= count; i++)
                {
                    try
                    {
                        shapeObject = null;
                        oleObject = null;

                        tName = string.Empty;

                        // A shape without an OLEFormat, or one whose ProgID cannot be read, raises
                        // an exception that this catch turns into continue. The surrounding
                        // finally block still releases oleObject and shapeObject for that
                        // position.
                        try
                        {
                            shapeObject = shapesObject.GetType().InvokeMember(
                                "Item", 
                                BindingFlags.InvokeMethod, 
                                null, 
                                shapesObject, 
                                new Object[] {i});

                            oleObject = shapeObject.GetType().InvokeMember(
                                "OLEFormat",
                                BindingFlags.GetProperty,
                                null,
                                shapeObject,
                                null);

                            tName = Convert.ToString(oleObject.GetType().InvokeMember(
                                "ProgID",
                                BindingFlags.GetProperty,
                                null,
                                oleObject,
                                null));
                        }
                        catch
                        {
                            continue;
                        }

                        // Shapes whose ProgID is null or empty are skipped before the match test.
                        if (tName == null || tName == string.Empty)
                        {
                            continue;
                        }

                        // A result other than -1 from Globals.IndexOfOBDELIXString counts as a
                        // match against the control's version-independent ProgID.
                        if (Globals.IndexOfOBDELIXString(tName, control.GetVersionIndependentProgID()) != -1)
                        {
                            olformatObject = null;

                            // The embedded control is read through OLEFormat.Object and its Name
                            // is added to the list. This block has no catch, so a failure here
                            // leaves the loop and the method once the finally blocks have released
                            // the objects taken so far.
                            try
                            {
                                olformatObject = oleObject.GetType().InvokeMember(
                                    "Object",
                                    BindingFlags.GetProperty,
                                    null,
                                    oleObject,
                                    null);

                                controlName = Convert.ToString(olformatObject.GetType().InvokeMember(
                                    "Name",
                                    BindingFlags.GetProperty,
                                    null,
                                    olformatObject,
                                    null));

                                listBox.Items.Add(controlName);
                            }
                            finally
                            {
                                if (olformatObject != null)
                                {
                                    Globals.ReleaseComObject(olformatObject);
                                }
                            }
                        }
                    }
                    finally
                    {
                        if (oleObject != null)
                        {
                            Globals.ReleaseComObject(oleObject);
                        }

                        if (shapeObject != null)
                        {
                            Globals.ReleaseComObject(shapeObject);
                        }
                    }
                }
            }
            finally
            {
                // Cleanup runs in reverse order of acquisition: the shapes collection, then the
                // document, then Documents, then Word itself. Each parent is therefore released
                // after the objects obtained from it.
                listBox.EndUpdate();

                if (shapesObject != null)
                {
                    Globals.ReleaseComObject(shapesObject);
                }

                if (itemObject != null)
                {
                    if (isDocOpened)
                    {
                        // Close gets Type.Missing for its three optional parameters, which marks
                        // them as omitted.
                        itemObject.GetType().InvokeMember(
                            "Close",
                            BindingFlags.InvokeMethod,
                            null,
                            itemObject,
                            new object[] { Type.Missing, Type.Missing, Type.Missing });
                    }

                    Globals.ReleaseComObject(itemObject);
                }

                if (docObject != null)
                {
                    Globals.ReleaseComObject(docObject);
                }

                if (curObject != null)
                {
                    if (fMANative)
                    {
                        // Quit receives false as its first argument here, which Word takes as not
                        // saving changes; the other methods in this designer call Quit with no
                        // arguments.
                        curObject.GetType().InvokeMember(
                            "Quit",
                            BindingFlags.InvokeMethod,
                            null,
                            curObject,
                            new Object[] { false });
                    }

                    Globals.ReleaseComObject(curObject);
                }
            }
        }

        /// <summary>
        /// Lists the names of the custom document properties of documentName's Word document in
        /// listBox and appends each value to values, in the same order. Position k in the list box
        /// therefore matches position k in values when both start empty. An empty documentName
        /// returns without doing anything.
        /// </summary>
        public override void ScanProperties(ListBox listBox, string documentName, ArrayList values)
        {
            int i = 0;
            int count = 0;

            string tName = string.Empty;

            object curObject = null;
            object docObject = null;
            object tItem = null;
            object itemObject = null;
            object collObject = null;
            object valueObject = null;

            if (documentName == string.Empty)
            {
                return;
            }

            // As in ScanMSFormsControls, the base call runs first and an empty ItemFullName
            // afterwards is reported as a missing document; here the message uses documentName.
            base.ScanProperties (listBox, documentName, values);

            if (ItemFullName == string.Empty)
            {
                throw new ApplicationException("Error: The '" + documentName + "' document is not found.");
            }

            if (!Globals.IsHostAppInstalled(OBDELIXOfficeHostApp.ohaWord))
            {
                throw new ApplicationException("Error: Microsoft Word application is not installed.");
            }

            bool fMANative = true;
            bool isDocOpened = false;
            string tString = Consts.obdelixOfficeProgIDs[(int)Globals.IndexOfApp(OBDELIXOfficeHostApp.ohaWord)];

            try
            {
                try
                {
                    curObject = Marshal.GetActiveObject(tString);
                }
                catch
                {
                }

                if (curObject != null)
                {
                    fMANative = false;
                }
                else
                {
                    Type tObj = Type.GetTypeFromProgID(tString);
                    curObject = Activator.CreateInstance(tObj);
                }

                i = 0;
                count = 0;

                // This try has a catch that swallows every error, so a failure to get Documents,
                // open the file or read the properties does not reach the caller. listBox and
                // values keep whatever was added before the failure.
                try
                {
                    docObject = curObject.GetType().InvokeMember(
                        "Documents",
                        BindingFlags.GetProperty,
                        null,
                        curObject,
                        null);

                    // FindDocument reuses an open copy; otherwise Open loads the file and
                    // isDocOpened marks it for closing, the same pattern as in
                    // ScanMSFormsControls.
                    itemObject = FindDocument(docObject, ItemFullName);

                    if (itemObject == null)
                    {
                        isDocOpened = true;

                        itemObject = docObject.GetType().InvokeMember(
                            "Open", 
                            BindingFlags.InvokeMethod,
                            null,
                            docObject,
                            new Object[] {ItemFullName});
                    }

                    // CustomDocumentProperties is the document's collection of user-defined
                    // properties. It is walked from 1 to Count, and each entry is fetched with
                    // Item as a property get by position.
                    collObject = itemObject.GetType().InvokeMember(
                        "CustomDocumentProperties",
                        BindingFlags.GetProperty,
                        null,
                        itemObject,
                        null);

                    count = Convert.ToInt32(collObject.GetType().InvokeMember(
                        "Count",
                        BindingFlags.GetProperty,
                        null,
                        collObject,
                        null));

                    listBox.BeginUpdate();

                    for (i = 1; i <= count; i++)
                    {
                        valueObject = null;
                        tItem = null;

                        tName = string.Empty;

                        try
                        {
                            tItem = collObject.GetType().InvokeMember(
                                "Item",
                                BindingFlags.GetProperty,
                                null,
                                collObject,
                                new Object[] {i});

                            tName = Convert.ToString(tItem.GetType().InvokeMember(
                                "Name",
                                BindingFlags.GetProperty,
                                null,
                                tItem,
                                null));

                            valueObject = tItem.GetType().InvokeMember(
                                "Value",
                                BindingFlags.GetProperty,
                                null,
                                tItem,
                                null);

                            // Name and value are added together and only for a non-empty name,
                            // which keeps listBox and values growing in step. An entry whose Name
                            // or Value read fails throws before either is added, and the catch
                            // further out ends the scan.
                            if (tName != string.Empty && tName != null)
                            {
                                listBox.Items.Add(tName);
                                values.Add(valueObject);
                            }
                        }
                        finally
                        {
                            if (tItem != null)
                            {
                                Globals.ReleaseComObject(tItem);
                            }
                        }
                    }
                }
                catch
                {
                }
            }
            finally
            {
                // The same reverse-order cleanup as in ScanMSFormsControls runs here, except that
                // Quit is called without arguments.
                listBox.EndUpdate();

                if (collObject != null)
                {
                    Globals.ReleaseComObject(collObject);
                }

                if (itemObject != null)
                {
                    if (isDocOpened)
                    {
                        itemObject.GetType().InvokeMember(
                            "Close",
                            BindingFlags.InvokeMethod,
                            null,
                            itemObject,
                            new object[] { Type.Missing, Type.Missing, Type.Missing });
                    }

                    Globals.ReleaseComObject(itemObject);
                }

                if (docObject != null)
                {
                    Globals.ReleaseComObject(docObject);
                }

                if (curObject != null)
                {
                    if (fMANative)
                    {
                        curObject.GetType().InvokeMember(
                            "Quit",
                            BindingFlags.InvokeMethod,
                            null,
                            curObject,
                            null);
                    }

                    Globals.ReleaseComObject(curObject);
                }
            }
        }

        /// <summary>
        /// Validates a pending change to the module's Document, PropertyId or PropertyValue before
        /// it is applied, opening the Word document where needed, and throws ApplicationException
        /// to reject a value. The new value is taken from the NewValue of the property's editor or
        /// converter. Each branch clears those NewValue fields in its finally block.
        /// </summary>
        protected override void ComponentPropertyChanging(object sender, ComponentChangingEventArgs e)
        {
            base.ComponentPropertyChanging(sender, e);

            // changingHandled is set before any branch runs, so later changing events skip this
            // body while the flag stays set; this method never clears it. Events whose Member is
            // null, meaning no single member is named, are ignored.
            if (!changingHandled && e.Member != null && e.Component is OBDELIXWordDocumentModule)
            {
                changingHandled = true;

                if (Globals.CompareOBDELIXStrings(e.Member.Name, "Document"))
                {
                    bool resetAll = false;

                    OBDELIXWordDocumentNameEditor curEditor = null;
                    OBDELIXForCheckingPurposesConverter curConverter = null;

                    try
                    {
                        // The property's UITypeEditor and TypeConverter are fetched through
                        // TypeDescriptor and cast with as. Either one is null when the property
                        // uses another type, and the steps that depend on it are then skipped.
                        curEditor = TypeDescriptor.GetProperties(e.Component)[e.Member.Name].GetEditor(typeof(UITypeEditor)) as OBDELIXWordDocumentNameEditor;
                        curConverter = TypeDescriptor.GetProperties(e.Component)[e.Member.Name].Converter as OBDELIXForCheckingPurposesConverter;

                        string fileName = string.Empty;

                        // A value chosen through the editor was already checked by it, so the
                        // check is skipped; resetAll is set only when the editor did not report
                        // Created.
                        if (curEditor != null && curEditor.NewValue != string.Empty)
                        {
                            resetAll = !curEditor.Created;
                            return;
                        }

                        if (curConverter != null)
                        {
                            // A value typed into the property grid arrives through the converter's
                            // NewValue. An empty one skips every check below and still sets
                            // resetAll.
                            fileName = curConverter.NewValue;
                        }

                        if (fileName != string.Empty)
                        {
                            // Path.GetFileName strips any folder, so only the bare name is
                            // validated and compared with Document. For example, Docs\LETTER.DOC
                            // becomes LETTER.DOC, whose extension is .DOC.
                            fileName = Path.GetFileName(fileName);

                            // Only the file name's extension is compared, using
                            // Globals.CompareOBDELIXStrings, and only .DOT and .DOC are accepted; for
                            // example, report.docx is rejected.
                            if (!(Globals.CompareOBDELIXStrings(Path.GetExtension(fileName), ".DOT")
                                || Globals.CompareOBDELIXStrings(Path.GetExtension(fileName), ".DOC")))
                            {
                                throw new ApplicationException("Error: The '" + fileName + "' document doesn't match format of this property.");
                            }

                            // The DTE and path lookup run only when the name differs from the
                            // current Document; entering the same name again skips them but still
                            // reaches resetAll. Each call is followed by a read of DTEObj or
                            // ItemFullName, and an empty result is rejected.
                            if (!Globals.CompareOBDELIXStrings((e.Component as OBDELIXWordDocumentModule).Document, fileName))
                            {
                                GetDTE();

                                if (DTEObj == null)
                                {
                                    throw new ApplicationException("Error: The active process of Visual Studio is not found.");
                                }

                                GetFullItemName(fileName);

                                if (ItemFullName == string.Empty)
                                {
                                    throw new ApplicationException("Error: The '" + fileName + "' document is not found.");
                                }
                            }
                        }

                        // resetAll becomes true only when no check threw. A rejected value
                        // therefore leaves PropertyId and PropertyValue untouched while the
                        // exception passes out through the finally block.
                        resetAll = true;
                    }
                    finally
                    {
                        // An accepted document change clears PropertyId and PropertyValue,
                        // because they describe properties of the previous document.
                        if (resetAll)
                        {
                            PropertyDescriptor curDesctptor = TypeDescriptor.GetProperties(e.Component)["PropertyId"];

                            if (curDesctptor != null)
                            {
                                curDesctptor.SetValue(instance, string.Empty);
                            }

                            curDesctptor = TypeDescriptor.GetProperties(e.Component)["PropertyValue"];

                            if (curDesctptor != null)
                            {
                                curDesctptor.SetValue(instance, string.Empty);
                            }
                        }

                        // The editor's and converter's NewValue are cleared on every exit from
                        // this branch, so a later change does not pick up a value meant for this
                        // one.
                        if (curEditor != null)
                        {
                            curEditor.NewValue = string.Empty;
                        }

                        if (curConverter != null)
                        {
                            curConverter.NewValue = string.Empty;
                        }
                    }
                }
                else if (Globals.CompareOBDELIXStrings(e.Member.Name, "PropertyId"))
                {
                    OBDELIXDocumentPropertiesEditor curEditor = null;
                    OBDELIXForCheckingPurposesConverter curConverter = null;

                    try
                    {
                        curEditor = TypeDescriptor.GetProperties(e.Component)[e.Member.Name].GetEditor(typeof(UITypeEditor)) as OBDELIXDocumentPropertiesEditor;
                        curConverter = TypeDescriptor.GetProperties(e.Component)[e.Member.Name].Converter as OBDELIXForCheckingPurposesConverter;

                        // The current Document is read through its descriptor. With no document
                        // set, this branch checks and changes nothing apart from clearing NewValue
                        // in its finally block.
                        PropertyDescriptor curDescriptor = TypeDescriptor.GetProperties(e.Component)["Document"];

                        string curDocument = Convert.ToString(curDescriptor.GetValue(instance));

                        if (curDocument != string.Empty)
                        {
                            string tName = string.Empty;

                            // As in the Document branch, a value picked through the editor returns
                            // here without opening the document.
                            if (curEditor != null && curEditor.NewValue != string.Empty)
                            {
                                return;
                            }

                            if (curConverter != null)
                            {
                                tName = curConverter.NewValue;
                            }

                            if (tName != string.Empty)
                            {
                                // The document is opened only when the typed name differs from the
                                // current PropertyId; an unchanged name leaves PropertyValue as it
                                // is.
                                if (!Globals.CompareOBDELIXStrings((e.Component as OBDELIXWordDocumentModule).PropertyId, tName))
                                {
                                    GetDTE();

                                    if (DTEObj == null)
                                    {
                                        throw new ApplicationException("Error: The active process of Visual Studio is not found.");
                                    }

                                    // The path is resolved for the current Document, because the
                                    // property name is looked up inside that document.
                                    GetFullItemName(curDocument);

                                    if (ItemFullName == string.Empty)
                                    {
                                        throw new ApplicationException("Error: The '" + curDocument + "' document is not found.");
                                    }

                                    if (!Globals.IsHostAppInstalled(OBDELIXOfficeHostApp.ohaWord))
                                    {
                                        throw new ApplicationException("Error: Microsoft Word application is not installed.");
                                    }

                                    bool fMANative = true;
                                    bool isDocOpened = false;

                                    object curObject = null;
                                    object valObject = null;
                                    object docObject = null;
                                    object itemObject = null;
                                    object colObject = null;
                                    object curProp = null;

                                    string tString = Consts.obdelixOfficeProgIDs[(int)Globals.IndexOfApp(OBDELIXOfficeHostApp.ohaWord)];

                                    try
                                    {
                                        try
                                        {
                                            curObject = Marshal.GetActiveObject(tString);
                                        }
                                        catch
                                        {
                                        }

                                        if (curObject != null)
                                        {
                                            fMANative = false;
                                        }
                                        else
                                        {
                                            Type tObj = Type.GetTypeFromProgID(tString);
                                            curObject = Activator.CreateInstance(tObj);
                                        }

                                        try
                                        {
                                            docObject = curObject.GetType().InvokeMember(
                                                "Documents",
                                                BindingFlags.GetProperty,
                                                null,
                                                curObject,
                                                null);

                                            itemObject = FindDocument(docObject, ItemFullName);

                                            if (itemObject == null)
                                            {
                                                isDocOpened = true;

                                                itemObject = docObject.GetType().InvokeMember(
                                                    "Open",
                                                    BindingFlags.InvokeMethod,
                                                    null,
                                                    docObject,
                                                    new Object[] {ItemFullName});
                                            }
                                        }
                                        catch (Exception ex)
                                        {
                                            // A failure to reach or open the document is shown in
                                            // a message box and the method returns without
                                            // throwing, unlike the other failures here. The
                                            // finally block below still closes and releases what
                                            // was taken.
                                            MessageBox.Show(ex.Message, ex.Source, MessageBoxButtons.OK, MessageBoxIcon.Error);

                                            return;
                                        }

                                        valObject = null;
                                        string curName = string.Empty;

                                        try
                                        {
                                            colObject = itemObject.GetType().InvokeMember(
                                                "CustomDocumentProperties",
                                                BindingFlags.GetProperty,
                                                null,
                                                itemObject,
                                                null);

                                            // Item is called with the typed name, so the lookup is
                                            // by name rather than by position. Any failure is
                                            // swallowed and leaves curName empty, which the check
                                            // after the finally block reports as a missing
                                            // property.
                                            curProp = colObject.GetType().InvokeMember(
                                                "Item",
                                                BindingFlags.GetProperty,
                                                null,
                                                colObject,
                                                new Object[] {tName});

                                            curName = Convert.ToString(curProp.GetType().InvokeMember(
                                                "Name",
                                                BindingFlags.GetProperty,
                                                null,
                                                curProp,
                                                null));

                                            valObject = curProp.GetType().InvokeMember(
                                                "Value",
                                                BindingFlags.GetProperty,
                                                null,
                                                curProp,
                                                null);
                                        }
                                        catch
                                        {
                                        }
                                        finally
                                        {
                                            if (curProp != null)
                                            {
                                                Globals.ReleaseComObject(curProp);
                                            }

                                            if (colObject != null)
                                            {
                                                Globals.ReleaseComObject(colObject);
                                            }
                                        }

                                        // On success PropertyValue is set to the found property's
                                        // value as text. For example, choosing a property named
                                        // Rev that holds 3 sets PropertyValue to 3.
                                        if (curName != string.Empty)
                                        {
                                            curDescriptor = TypeDescriptor.GetProperties(e.Component)["PropertyValue"];

                                            curDescriptor.SetValue(instance, valObject.ToString());
                                        }
                                        else
                                        {
                                            throw new ApplicationException("Error: The '" + tName + "' property is not found.");
                                        }
                                    }
                                    finally
                                    {
                                        // This finally block closes only a document this branch
                                        // opened and quits only a Word it started. curProp and
                                        // colObject were already released in the inner finally
                                        // block above.
                                        if (itemObject != null)
                                        {
                                            if (isDocOpened)
                                            {
                                                itemObject.GetType().InvokeMember(
                                                    "Close",
                                                    BindingFlags.InvokeMethod,
                                                    null,
                                                    itemObject,
                                                    new object[] { Type.Missing, Type.Missing, Type.Missing });
                                            }

                                            Globals.ReleaseComObject(itemObject);
                                        }

                                        if (docObject != null)
                                        {
                                            Globals.ReleaseComObject(docObject);
                                        }

                                        if (curObject != null)
                                        {
                                            if (fMANative)
                                            {
                                                curObject.GetType().InvokeMember(
                                                    "Quit",
                                                    BindingFlags.InvokeMethod,
                                                    null,
                                                    curObject,
                                                    null);
                                            }

                                            Globals.ReleaseComObject(curObject);
                                        }
                                    }
                                }
                            }
                            else
                            {
                                // An empty typed name clears PropertyValue instead of looking
                                // anything up.
                                curDescriptor = TypeDescriptor.GetProperties(e.Component)["PropertyValue"];

                                curDescriptor.SetValue(instance, string.Empty);
                            }
                        }
                    }
                    finally
                    {
                        if (curEditor != null)
                        {
                            curEditor.NewValue = string.Empty;
                        }

                        if (curConverter != null)
                        {
                            curConverter.NewValue = string.Empty;
                        }
                    }
                }
                else if (Globals.CompareOBDELIXStrings(e.Member.Name, "PropertyValue"))
                {
                    OBDELIXForCheckingPurposesConverter curConverter = null;

                    try
                    {
                        curConverter = TypeDescriptor.GetProperties(e.Component)[e.Member.Name].Converter as OBDELIXForCheckingPurposesConverter;

                        PropertyDescriptor curDescriptor = TypeDescriptor.GetProperties(e.Component)["Document"];

                        string curDocument = Convert.ToString(curDescriptor.GetValue(instance));

                        curDescriptor = TypeDescriptor.GetProperties(e.Component)["PropertyId"];

                        string curProperty = Convert.ToString(curDescriptor.GetValue(instance));

                        // The typed value is checked only when both Document and PropertyId are
                        // set; otherwise the change passes without starting Word.
                        if (curDocument != string.Empty && curProperty != string.Empty)
                        {
                            string tName = string.Empty;

                            if (curConverter != null)
                            {
                                tName = curConverter.NewValue;
                            }

                            // No lookup happens for an empty value, or for one equal to the
                            // current PropertyValue under Globals.CompareOBDELIXStrings.
                            if (tName != string.Empty && !Globals.CompareOBDELIXStrings((e.Component as OBDELIXWordDocumentModule).PropertyValue, tName))
                            {
                                GetDTE();

                                if (DTEObj == null)
                                {
                                    throw new ApplicationException("Error: The active process of Visual Studio is not found.");
                                }

                                GetFullItemName(curDocument);

                                if (ItemFullName == string.Empty)
                                {
                                    throw new ApplicationException("Error: The '" + curDocument + "' document is not found.");
                                }

                                if (!Globals.IsHostAppInstalled(OBDELIXOfficeHostApp.ohaWord))
                                {
                                    throw new ApplicationException("Error: Microsoft Word application is not installed.");
                                }

                                bool fMANative = true;
                                bool isDocOpened = false;

                                object curObject = null;
                                object valObject = null;
                                object docObject = null;
                                object itemObject = null;
                                object colObject = null;
                                object tObject = null;

                                string tString = Consts.obdelixOfficeProgIDs[(int)Globals.IndexOfApp(OBDELIXOfficeHostApp.ohaWord)];

                                try
                                {
                                    try
                                    {
                                        curObject = Marshal.GetActiveObject(tString);
                                    }
                                    catch
                                    {
                                    }

                                    if (curObject != null)
                                    {
                                        fMANative = false;
                                    }
                                    else
                                    {
                                        Type tObj = Type.GetTypeFromProgID(tString);
                                        curObject = Activator.CreateInstance(tObj);
                                    }

                                    try
                                    {
                                        docObject = curObject.GetType().InvokeMember(
                                            "Documents",
                                            BindingFlags.GetProperty,
                                            null,
                                            curObject,
                                            null);

                                        itemObject = FindDocument(docObject, ItemFullName);

                                        if (itemObject == null)
                                        {
                                            isDocOpened = true;

                                            itemObject = docObject.GetType().InvokeMember(
                                                "Open",
                                                BindingFlags.InvokeMethod,
                                                null,
                                                docObject,
                                                new Object[] {ItemFullName});
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        // As in the PropertyId branch, an unreachable document is
                                        // shown in a message box and the method returns without
                                        // rejecting the value.
                                        MessageBox.Show(ex.Message, ex.Source, MessageBoxButtons.OK, MessageBoxIcon.Error);

                                        return;
                                    }

                                    valObject = null;

                                    try
                                    {
                                        colObject = itemObject.GetType().InvokeMember(
                                            "CustomDocumentProperties",
                                            BindingFlags.GetProperty,
                                            null,
                                            itemObject,
                                            null);

                                        // The property is fetched by the current PropertyId name.
                                        // Any failure is swallowed and leaves valObject null,
                                        // which is then reported as a missing property.
                                        tObject = colObject.GetType().InvokeMember(
                                            "Item",
                                            BindingFlags.GetProperty,
                                            null,
                                            colObject,
                                            new Object[] {curProperty});

                                        valObject = tObject.GetType().InvokeMember(
                                            "Value",
                                            BindingFlags.GetProperty,
                                            null,
                                            tObject,
                                            null);
                                    }
                                    catch
                                    {
                                    }
                                    finally
                                    {
                                        if (tObject != null)
                                        {
                                            Globals.ReleaseComObject(tObject);
                                        }

                                        if (colObject != null)
                                        {
                                            Globals.ReleaseComObject(colObject);
                                        }
                                    }

                                    // For example, when the document's property Rev holds 3,
                                    // typing 3 passes and typing 4 throws. A property that cannot
                                    // be read, or whose Value is null, is reported as not found.
                                    if (valObject != null)
                                    {
                                        // The typed value must equal the property's value in the
                                        // document under Globals.CompareOBDELIXStrings, so this
                                        // property cannot take a value other than the stored one.
                                        if (!Globals.CompareOBDELIXStrings(tName, valObject.ToString()))
                                        {
                                            throw new ApplicationException("Error: The '" + tName + "' value is not correct value for the '" + curProperty + "' property.");
                                        }
                                    }
                                    else
                                    {
                                        throw new ApplicationException("Error: The '" + curProperty + "' property is not found.");
                                    }
                                }
                                finally
                                {
                                    // Cleanup mirrors the scans, whether the check passed or
                                    // threw: a document opened here is closed, a Word started here
                                    // is quit, and all references are released.
                                    if (itemObject != null)
                                    {
                                        if (isDocOpened)
                                        {
                                            itemObject.GetType().InvokeMember(
                                                "Close",
                                                BindingFlags.InvokeMethod,
                                                null,
                                                itemObject,
                                                new object[] { Type.Missing, Type.Missing, Type.Missing });
                                        }

                                        Globals.ReleaseComObject(itemObject);
                                    }

                                    if (docObject != null)
                                    {
                                        Globals.ReleaseComObject(docObject);
                                    }

                                    if (curObject != null)
                                    {
                                        if (fMANative)
                                        {
                                            curObject.GetType().InvokeMember(
                                                "Quit",
                                                BindingFlags.InvokeMethod,
                                                null,
                                                curObject,
                                                null);
                                        }

                                        Globals.ReleaseComObject(curObject);
                                    }
                                }
                            }
                        }
                    }
                    finally
                    {
                        // The converter's NewValue is cleared on every exit, so the next change
                        // starts without it.
                        if (curConverter != null)
                        {
                            curConverter.NewValue = string.Empty;
                        }
                    }
                }
            }
        }
    }
}
