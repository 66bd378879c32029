/*
 * Wraps a set of remote SOAP operations behind ordinary C# methods, so callers can log in, look up
 * contacts by email address, fetch records linked to a contact, file email messages and
 * attachments, and list, add, update or delete contacts, tasks and calendar entries. Each
 * operation comes as a blocking method plus a Begin/End pair. All three hand the operation name
 * and an argument array to the base SoapHttpClientProtocol, which builds the RPC request, posts it
 * to Url and decodes the reply into an object array whose first element is cast to the declared
 * return type. The instance's only state is what the base protocol holds, chiefly the Url chosen
 * in the constructor, so every call on one instance goes to that endpoint unless Url is
 * reassigned.
 */
namespace GarsaVik.bravalin {
    using System.Diagnostics;
    using System.Web.Services;
    using System.ComponentModel;
    using System.Web.Services.Protocols;
    using System;
    using System.Xml.Serialization;
    
    
    /// <summary>
    /// Registers the record types with the SOAP-encoded serializer built for this class, so values
    /// that carry an xsi:type in encoded messages can be mapped to these classes when requests are
    /// written and replies are read.
    /// </summary>
    [System.Xml.Serialization.SoapIncludeAttribute(typeof(contactdetail))]
    [System.Xml.Serialization.SoapIncludeAttribute(typeof(projectdetail))]
    [System.Xml.Serialization.SoapIncludeAttribute(typeof(quotedetail))]
    [System.Xml.Serialization.SoapIncludeAttribute(typeof(salesorderdetail))]
    [System.Xml.Serialization.SoapIncludeAttribute(typeof(purchaseorderdetail))]
    [System.Xml.Serialization.SoapIncludeAttribute(typeof(invoicedetail))]
    [System.Xml.Serialization.SoapIncludeAttribute(typeof(taskdetail))]
    [System.Xml.Serialization.SoapIncludeAttribute(typeof(clndrdetail))]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Web.Services.WebServiceBindingAttribute(Name="vtigerolserviceBinding", Namespace="http://localhost/soap/vtigerolservice")]
    public class vtigerolservice : System.Web.Services.Protocols.SoapHttpClientProtocol {
        
        /// <summary>
        /// Picks the endpoint once per instance. The application setting keyed by the full class
        /// name wins when present; otherwise the built-in default address is used. Url is a public
        /// base property, so a caller can still point one instance elsewhere after construction,
        /// and every later call on that instance then uses the new value.
        /// </summary>
        public vtigerolservice() {
            // AppSettings returns null when the key is absent from the configuration file, and
            // that is the only case the fallback below handles.
            string urlSetting = System.Configuration.ConfigurationSettings.AppSettings["GarsaVik.bravalin.vtigerolservice"];
            if ((urlSetting != null)) {
                this.Url = urlSetting + "";
            }
            else {
                // Reached only when the key is missing, so a deployment without the setting talks
                // to this fixed address.
                this.Url = "http://localhost/cynobex_pm/outlookservice.php";
            }
        }
        
        /// <summary>
        /// The first argument is sent as the SOAPAction header, and RequestNamespace and
        /// ResponseNamespace set the namespace of the wrapper elements. Every operation in the
        /// class repeats the same pair of namespaces, so a change on the server side has to be
        /// copied onto each attribute.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/outlookservice.php/LoginToVtiger", RequestNamespace="http://www.vtigercrm.com/vtigercrm", ResponseNamespace="http://www.vtigercrm.com/vtigercrm")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string LoginToVtiger(string userid, string password) {
            // Invoke looks up this method's metadata by the name given, so the string must match
            // the C# method name exactly. The argument array is matched to the declared parameters
            // by position, so userid must stay first. The call blocks until the HTTP reply
            // arrives. A SOAP fault comes back as a SoapException and a transport failure as a
            // WebException, not as a return value.
            object[] results = this.Invoke("LoginToVtiger", new object[] {
                        userid,
                        password});
            // results holds the decoded values with the return value at index 0. The cast throws
            // InvalidCastException if the reply carries another type, while a nil return simply
            // yields null.
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Starts the same login request without blocking and returns at once. callback, if given,
        /// runs once the reply has arrived, and asyncState is handed back through
        /// IAsyncResult.AsyncState. Passing the synchronous method's name lets the base class reuse
        /// that method's SOAP attributes.
        /// </summary>
        public System.IAsyncResult BeginLoginToVtiger(string userid, string password, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("LoginToVtiger", new object[] {
                        userid,
                        password}, callback, asyncState);
        }
        
        /// <summary>
        /// Must be called with the IAsyncResult from BeginLoginToVtiger to collect the result. It
        /// blocks if the reply has not arrived yet, and a fault or transport error from the call is
        /// thrown here rather than in the Begin method.
        /// </summary>
        public string EndLoginToVtiger(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/outlookservice.php/SearchContactsByEmail", RequestNamespace="http://www.vtigercrm.com/vtigercrm", ResponseNamespace="http://www.vtigercrm.com/vtigercrm")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public contactdetail[] SearchContactsByEmail(string username, string emailaddress) {
            // Sends the username and the address to match, and the reply decodes into
            // contactdetail records. A nil reply becomes null rather than an empty array, so
            // callers should check before iterating.
            object[] results = this.Invoke("SearchContactsByEmail", new object[] {
                        username,
                        emailaddress});
            return ((contactdetail[])(results[0]));
        }
        
        /// <summary>
        /// Same request as SearchContactsByEmail but asynchronous; pair each call with exactly one
        /// EndSearchContactsByEmail on the returned IAsyncResult.
        /// </summary>
        public System.IAsyncResult BeginSearchContactsByEmail(string username, string emailaddress, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("SearchContactsByEmail", new object[] {
                        username,
                        emailaddress}, callback, asyncState);
        }
        
        public contactdetail[] EndSearchContactsByEmail(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((contactdetail[])(results[0]));
        }
        
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/outlookservice.php/SearchContactsLinkedProjects", RequestNamespace="http://www.vtigercrm.com/vtigercrm", ResponseNamespace="http://www.vtigercrm.com/vtigercrm")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public projectdetail[] SearchContactsLinkedProjects(string contactid) {
            // Takes only the contact identifier, with no username, and maps the reply onto
            // projectdetail records.
            object[] results = this.Invoke("SearchContactsLinkedProjects", new object[] {
                        contactid});
            return ((projectdetail[])(results[0]));
        }
        
        public System.IAsyncResult BeginSearchContactsLinkedProjects(string contactid, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("SearchContactsLinkedProjects", new object[] {
                        contactid}, callback, asyncState);
        }
        
        public projectdetail[] EndSearchContactsLinkedProjects(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((projectdetail[])(results[0]));
        }
        
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/outlookservice.php/SearchContactsLinkedHelpdesk", RequestNamespace="http://www.vtigercrm.com/vtigercrm", ResponseNamespace="http://www.vtigercrm.com/vtigercrm")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public contactdetail[] SearchContactsLinkedHelpdesk(string contactid) {
            // The reply is decoded into contactdetail, the same type the contact searches use, so
            // helpdesk results reach the caller only through the fields contactdetail defines.
            object[] results = this.Invoke("SearchContactsLinkedHelpdesk", new object[] {
                        contactid});
            return ((contactdetail[])(results[0]));
        }
        
        public System.IAsyncResult BeginSearchContactsLinkedHelpdesk(string contactid, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("SearchContactsLinkedHelpdesk", new object[] {
                        contactid}, callback, asyncState);
        }
        
        public contactdetail[] EndSearchContactsLinkedHelpdesk(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((contactdetail[])(results[0]));
        }
        
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/outlookservice.php/SearchContactsLinkedCompanies", RequestNamespace="http://www.vtigercrm.com/vtigercrm", ResponseNamespace="http://www.vtigercrm.com/vtigercrm")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public contactdetail[] SearchContactsLinkedCompanies(string contactid) {
            // Like the helpdesk lookup, this one is typed as contactdetail, so company data can
            // only come back in the members that class exposes.
            object[] results = this.Invoke("SearchContactsLinkedCompanies", new object[] {
                        contactid});
            return ((contactdetail[])(results[0]));
        }
        
        public System.IAsyncResult BeginSearchContactsLinkedCompanies(string contactid, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("SearchContactsLinkedCompanies", new object[] {
                        contactid}, callback, asyncState);
        }
        
        public contactdetail[] EndSearchContactsLinkedCompanies(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((contactdetail[])(results[0]));
        }
        
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/outlookservice.php/SearchContactsLinkedOpportunities", RequestNamespace="http://www.vtigercrm.com/vtigercrm", ResponseNamespace="http://www.vtigercrm.com/vtigercrm")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public contactdetail[] SearchContactsLinkedOpportunities(string contactid) {
            // Also decoded as contactdetail; of the linked-record searches, only projects, quotes,
            // sales orders, purchase orders and invoices use their own record types.
            object[] results = this.Invoke("SearchContactsLinkedOpportunities", new object[] {
                        contactid});
            return ((contactdetail[])(results[0]));
        }
        
        public System.IAsyncResult BeginSearchContactsLinkedOpportunities(string contactid, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("SearchContactsLinkedOpportunities", new object[] {
                        contactid}, callback, asyncState);
        }
        
        public contactdetail[] EndSearchContactsLinkedOpportunities(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((contactdetail[])(results[0]));
        }
        
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/outlookservice.php/SearchContactsLinkedQuotes", RequestNamespace="http://www.vtigercrm.com/vtigercrm", ResponseNamespace="http://www.vtigercrm.com/vtigercrm")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public quotedetail[] SearchContactsLinkedQuotes(string contactid) {
            // Maps the reply to quotedetail, one of the types registered with SoapInclude on the
            // class.
            object[] results = this.Invoke("SearchContactsLinkedQuotes", new object[] {
                        contactid});
            return ((quotedetail[])(results[0]));
        }
        
        public System.IAsyncResult BeginSearchContactsLinkedQuotes(string contactid, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("SearchContactsLinkedQuotes", new object[] {
                        contactid}, callback, asyncState);
        }
        
        public quotedetail[] EndSearchContactsLinkedQuotes(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((quotedetail[])(results[0]));
        }
        
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/outlookservice.php/SearchContactsLinkedSalesOrders", RequestNamespace="http://www.vtigercrm.com/vtigercrm", ResponseNamespace="http://www.vtigercrm.com/vtigercrm")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public salesorderdetail[] SearchContactsLinkedSalesOrders(string contactid) {
            // Same single-identifier shape as the other linked searches; only the operation name
            // and the salesorderdetail result type differ.
            object[] results = this.Invoke("SearchContactsLinkedSalesOrders", new object[] {
                        contactid});
            return ((salesorderdetail[])(results[0]));
        }
        
        public System.IAsyncResult BeginSearchContactsLinkedSalesOrders(string contactid, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("SearchContactsLinkedSalesOrders", new object[] {
                        contactid}, callback, asyncState);
        }
        
        public salesorderdetail[] EndSearchContactsLinkedSalesOrders(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((salesorderdetail[])(results[0]));
        }
        
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/outlookservice.php/SearchContactsLinkedPurchaseOrders", RequestNamespace="http://www.vtigercrm.com/vtigercrm", ResponseNamespace="http://www.vtigercrm.com/vtigercrm")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public purchaseorderdetail[] SearchContactsLinkedPurchaseOrders(string contactid) {
            // Returns purchaseorderdetail records; a nil reply yields null, as with every
            // array-returning call here.
            object[] results = this.Invoke("SearchContactsLinkedPurchaseOrders", new object[] {
                        contactid});
            return ((purchaseorderdetail[])(results[0]));
        }
        
        public System.IAsyncResult BeginSearchContactsLinkedPurchaseOrders(string contactid, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("SearchContactsLinkedPurchaseOrders", new object[] {
                        contactid}, callback, asyncState);
        }
        
        public purchaseorderdetail[] EndSearchContactsLinkedPurchaseOrders(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((purchaseorderdetail[])(results[0]));
        }
        
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/outlookservice.php/SearchContactsLinkedInvoices", RequestNamespace="http://www.vtigercrm.com/vtigercrm", ResponseNamespace="http://www.vtigercrm.com/vtigercrm")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public invoicedetail[] SearchContactsLinkedInvoices(string contactid) {
            // Returns invoicedetail records for the given contact identifier.
            object[] results = this.Invoke("SearchContactsLinkedInvoices", new object[] {
                        contactid});
            return ((invoicedetail[])(results[0]));
        }
        
        public System.IAsyncResult BeginSearchContactsLinkedInvoices(string contactid, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("SearchContactsLinkedInvoices", new object[] {
                        contactid}, callback, asyncState);
        }
        
        public invoicedetail[] EndSearchContactsLinkedInvoices(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((invoicedetail[])(results[0]));
        }
        
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/outlookservice.php/AddMessageToContact", RequestNamespace="http://www.vtigercrm.com/vtigercrm", ResponseNamespace="http://www.vtigercrm.com/vtigercrm")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string AddMessageToContact(string username, string contactid, emailmsgdetail msgdtls) {
            // The third argument is a whole emailmsgdetail object, which the encoded serializer
            // writes as a nested struct from its public members. The reply string is passed back
            // unchanged; this class does not inspect it.
            object[] results = this.Invoke("AddMessageToContact", new object[] {
                        username,
                        contactid,
                        msgdtls});
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Sends the same three values in the same order as AddMessageToContact, because the array
        /// is bound to that method's parameter list.
        /// </summary>
        public System.IAsyncResult BeginAddMessageToContact(string username, string contactid, emailmsgdetail msgdtls, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("AddMessageToContact", new object[] {
                        username,
                        contactid,
                        msgdtls}, callback, asyncState);
        }
        
        public string EndAddMessageToContact(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/outlookservice.php/AddEmailAttachment", RequestNamespace="http://www.vtigercrm.com/vtigercrm", ResponseNamespace="http://www.vtigercrm.com/vtigercrm")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string AddEmailAttachment(string emailid, string filedata, string filename, string filesize, string filetype, string username) {
            // File content travels as the string filedata and its size as the string filesize, so
            // whatever text the caller prepared is sent as is; nothing here converts, measures or
            // checks either value.
            object[] results = this.Invoke("AddEmailAttachment", new object[] {
                        emailid,
                        filedata,
                        filename,
                        filesize,
                        filetype,
                        username});
            return ((string)(results[0]));
        }
        
        public System.IAsyncResult BeginAddEmailAttachment(string emailid, string filedata, string filename, string filesize, string filetype, string username, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("AddEmailAttachment", new object[] {
                        emailid,
                        filedata,
                        filename,
                        filesize,
                        filetype,
                        username}, callback, asyncState);
        }
        
        public string EndAddEmailAttachment(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/outlookservice.php/AddEmailAttachmentNew", RequestNamespace="http://www.vtigercrm.com/vtigercrm", ResponseNamespace="http://www.vtigercrm.com/vtigercrm")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string AddEmailAttachmentNew(string emailid, string filedata, string filename, string friendlyname, string filesize, string filetype, string gsContactId, string gsProjectId, string gsHelpdeskId, string gsCompanyId, string gsOpportunityId, string gsSalesOrderId, string gsInvoiceId, string gsQuoteId, string gsPurchaseOrderId, string username) {
            // Sixteen string arguments go out in exactly this order. Because they all share one
            // type, swapping two of them, for example gsInvoiceId and gsQuoteId, still compiles
            // but sends each value under the other's parameter name. Edits here must keep the
            // array in step with the parameter list.
            object[] results = this.Invoke("AddEmailAttachmentNew", new object[] {
                        emailid,
                        filedata,
                        filename,
                        friendlyname,
                        filesize,
                        filetype,
                        gsContactId,
                        gsProjectId,
                        gsHelpdeskId,
                        gsCompanyId,
                        gsOpportunityId,
                        gsSalesOrderId,
                        gsInvoiceId,
                        gsQuoteId,
                        gsPurchaseOrderId,
                        username});
            return ((string)(results[0]));
        }
        
        public System.IAsyncResult BeginAddEmailAttachmentNew(string emailid, string filedata, string filename, string friendlyname, string filesize, string filetype, string gsContactId, string gsProjectId, string gsHelpdeskId, string gsCompanyId, string gsOpportunityId, string gsSalesOrderId, string gsInvoiceId, string gsQuoteId, string gsPurchaseOrderId, string username, System.AsyncCallback callback, object asyncState) {
            // Repeats the same sixteen values in the same order. A change to the synchronous
            // signature must be copied here, because this array is bound to that signature's
            // parameters.
            return this.BeginInvoke("AddEmailAttachmentNew", new object[] {
                        emailid,
                        filedata,
                        filename,
                        friendlyname,
                        filesize,
                        filetype,
                        gsContactId,
                        gsProjectId,
                        gsHelpdeskId,
                        gsCompanyId,
                        gsOpportunityId,
                        gsSalesOrderId,
                        gsInvoiceId,
                        gsQuoteId,
                        gsPurchaseOrderId,
                        username}, callback, asyncState);
        }
        
        /// <summary>
        /// Collects the reply string for an attachment upload started with
        /// BeginAddEmailAttachmentNew, and throws any fault raised during that call.
        /// </summary>
        public string EndAddEmailAttachmentNew(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/outlookservice.php/GetContacts", RequestNamespace="http://www.vtigercrm.com/vtigercrm", ResponseNamespace="http://www.vtigercrm.com/vtigercrm")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public contactdetail[] GetContacts(string username, string modifiedtime) {
            // modifiedtime is passed as a plain string, so its format is whatever the caller
            // supplies. The reply decodes to contactdetail records.
            object[] results = this.Invoke("GetContacts", new object[] {
                        username,
                        modifiedtime});
            return ((contactdetail[])(results[0]));
        }
        
        public System.IAsyncResult BeginGetContacts(string username, string modifiedtime, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetContacts", new object[] {
                        username,
                        modifiedtime}, callback, asyncState);
        }
        
        public contactdetail[] EndGetContacts(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((contactdetail[])(results[0]));
        }
        
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/outlookservice.php/AddContacts", RequestNamespace="http://www.vtigercrm.com/vtigercrm", ResponseNamespace="http://www.vtigercrm.com/vtigercrm")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string AddContacts(string username, contactdetail[] cntdtls) {
            // The whole array is serialized into one request, so the message grows with the number
            // of contacts, and a single fault throws for the entire call rather than per contact.
            object[] results = this.Invoke("AddContacts", new object[] {
                        username,
                        cntdtls});
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Asynchronous form of AddContacts. The array is only referenced by the argument list, so
        /// changing its elements before the request is written could change what is sent.
        /// </summary>
        public System.IAsyncResult BeginAddContacts(string username, contactdetail[] cntdtls, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("AddContacts", new object[] {
                        username,
                        cntdtls}, callback, asyncState);
        }
        
        public string EndAddContacts(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/outlookservice.php/UpdateContacts", RequestNamespace="http://www.vtigercrm.com/vtigercrm", ResponseNamespace="http://www.vtigercrm.com/vtigercrm")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string UpdateContacts(string username, contactdetail[] cntdtls) {
            // Same shape as AddContacts; only the operation name sent to the server differs, so
            // the two are easy to confuse when editing.
            object[] results = this.Invoke("UpdateContacts", new object[] {
                        username,
                        cntdtls});
            return ((string)(results[0]));
        }
        
        public System.IAsyncResult BeginUpdateContacts(string username, contactdetail[] cntdtls, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("UpdateContacts", new object[] {
                        username,
                        cntdtls}, callback, asyncState);
        }
        
        public string EndUpdateContacts(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/outlookservice.php/DeleteContacts", RequestNamespace="http://www.vtigercrm.com/vtigercrm", ResponseNamespace="http://www.vtigercrm.com/vtigercrm")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string DeleteContacts(string username, string crmid) {
            // Removes by one crmid string per call; deleting several contacts takes one round trip
            // each.
            object[] results = this.Invoke("DeleteContacts", new object[] {
                        username,
                        crmid});
            return ((string)(results[0]));
        }
        
        public System.IAsyncResult BeginDeleteContacts(string username, string crmid, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("DeleteContacts", new object[] {
                        username,
                        crmid}, callback, asyncState);
        }
        
        public string EndDeleteContacts(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/outlookservice.php/GetTasks", RequestNamespace="http://www.vtigercrm.com/vtigercrm", ResponseNamespace="http://www.vtigercrm.com/vtigercrm")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public taskdetail[] GetTasks(string username) {
            // Sends only the username and returns taskdetail records, or null on a nil reply.
            object[] results = this.Invoke("GetTasks", new object[] {
                        username});
            return ((taskdetail[])(results[0]));
        }
        
        public System.IAsyncResult BeginGetTasks(string username, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetTasks", new object[] {
                        username}, callback, asyncState);
        }
        
        public taskdetail[] EndGetTasks(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((taskdetail[])(results[0]));
        }
        
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/outlookservice.php/AddTasks", RequestNamespace="http://www.vtigercrm.com/vtigercrm", ResponseNamespace="http://www.vtigercrm.com/vtigercrm")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string AddTasks(string username, taskdetail[] taskdtls) {
            // Sends a taskdetail array in one request, with the same batch behaviour as
            // AddContacts.
            object[] results = this.Invoke("AddTasks", new object[] {
                        username,
                        taskdtls});
            return ((string)(results[0]));
        }
        
        public System.IAsyncResult BeginAddTasks(string username, taskdetail[] taskdtls, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("AddTasks", new object[] {
                        username,
                        taskdtls}, callback, asyncState);
        }
        
        public string EndAddTasks(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/outlookservice.php/UpdateTasks", RequestNamespace="http://www.vtigercrm.com/vtigercrm", ResponseNamespace="http://www.vtigercrm.com/vtigercrm")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string UpdateTasks(string username, taskdetail[] taskdtls) {
            // Identical in form to AddTasks; the operation name is what separates an update from
            // an add.
            object[] results = this.Invoke("UpdateTasks", new object[] {
                        username,
                        taskdtls});
            return ((string)(results[0]));
        }
        
        public System.IAsyncResult BeginUpdateTasks(string username, taskdetail[] taskdtls, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("UpdateTasks", new object[] {
                        username,
                        taskdtls}, callback, asyncState);
        }
        
        public string EndUpdateTasks(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/outlookservice.php/DeleteTasks", RequestNamespace="http://www.vtigercrm.com/vtigercrm", ResponseNamespace="http://www.vtigercrm.com/vtigercrm")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string DeleteTasks(string username, string crmid) {
            // Takes a single crmid, mirroring DeleteContacts.
            object[] results = this.Invoke("DeleteTasks", new object[] {
                        username,
                        crmid});
            return ((string)(results[0]));
        }
        
        public System.IAsyncResult BeginDeleteTasks(string username, string crmid, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("DeleteTasks", new object[] {
                        username,
                        crmid}, callback, asyncState);
        }
        
        public string EndDeleteTasks(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/outlookservice.php/GetClndr", RequestNamespace="http://www.vtigercrm.com/vtigercrm", ResponseNamespace="http://www.vtigercrm.com/vtigercrm")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public clndrdetail[] GetClndr(string username) {
            // Fetches clndrdetail records for the user; like GetTasks, it sends no modified-time
            // filter.
            object[] results = this.Invoke("GetClndr", new object[] {
                        username});
            return ((clndrdetail[])(results[0]));
        }
        
        public System.IAsyncResult BeginGetClndr(string username, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetClndr", new object[] {
                        username}, callback, asyncState);
        }
        
        public clndrdetail[] EndGetClndr(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((clndrdetail[])(results[0]));
        }
        
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/outlookservice.php/AddClndr", RequestNamespace="http://www.vtigercrm.com/vtigercrm", ResponseNamespace="http://www.vtigercrm.com/vtigercrm")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string AddClndr(string username, clndrdetail[] clndrdtls) {
            // Adds calendar entries as one batch request carrying the whole clndrdetail array.
            object[] results = this.Invoke("AddClndr", new object[] {
                        username,
                        clndrdtls});
            return ((string)(results[0]));
        }
        
        public System.IAsyncResult BeginAddClndr(string username, clndrdetail[] clndrdtls, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("AddClndr", new object[] {
                        username,
                        clndrdtls}, callback, asyncState);
        }
        
        public string EndAddClndr(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/outlookservice.php/UpdateClndr", RequestNamespace="http://www.vtigercrm.com/vtigercrm", ResponseNamespace="http://www.vtigercrm.com/vtigercrm")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string UpdateClndr(string username, clndrdetail[] clndrdtls) {
            // Same argument layout as AddClndr; only the operation name differs.
            object[] results = this.Invoke("UpdateClndr", new object[] {
                        username,
                        clndrdtls});
            return ((string)(results[0]));
        }
        
        public System.IAsyncResult BeginUpdateClndr(string username, clndrdetail[] clndrdtls, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("UpdateClndr", new object[] {
                        username,
                        clndrdtls}, callback, asyncState);
        }
        
        public string EndUpdateClndr(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/outlookservice.php/DeleteClndr", RequestNamespace="http://www.vtigercrm.com/vtigercrm", ResponseNamespace="http://www.vtigercrm.com/vtigercrm")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string DeleteClndr(string username, string crmid) {
            // Deletes one calendar entry per call by its crmid string.
            object[] results = this.Invoke("DeleteClndr", new object[] {
                        username,
                        crmid});
            return ((string)(results[0]));
        }
        
        public System.IAsyncResult BeginDeleteClndr(string username, string crmid, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("DeleteClndr", new object[] {
                        username,
                        crmid}, callback, asyncState);
        }
        
        public string EndDeleteClndr(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/outlookservice.php/AddMessageToEntity", RequestNamespace="http://www.vtigercrm.com/vtigercrm", ResponseNamespace="http://www.vtigercrm.com/vtigercrm")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string AddMessageToEntity(string username, string emailid, string entityid) {
            // Links records by identifier only: the message is named by emailid and the target
            // record by entityid, so no message body or attachment is sent.
            object[] results = this.Invoke("AddMessageToEntity", new object[] {
                        username,
                        emailid,
                        entityid});
            return ((string)(results[0]));
        }
        
        public System.IAsyncResult BeginAddMessageToEntity(string username, string emailid, string entityid, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("AddMessageToEntity", new object[] {
                        username,
                        emailid,
                        entityid}, callback, asyncState);
        }
        
        /// <summary>
        /// Finishes a BeginAddMessageToEntity call; it blocks until the reply arrives and rethrows
        /// any fault from the request.
        /// </summary>
        public string EndAddMessageToEntity(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
    }
}
