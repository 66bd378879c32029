/*
 * Calls one SOAP service over HTTP. Each public method copies its arguments, in declaration order,
 * into an object array and hands it, with an operation name, to the inherited
 * SoapHttpClientProtocol. The base class writes an RPC-encoded request, posts it to Url, and
 * returns the decoded reply as an array whose first element is cast to the method's return type.
 * Each operation has three methods: a blocking call, a Begin method that starts the same request
 * and returns an IAsyncResult, and an End method that waits on that result and casts it. The
 * operation name string, not the C# method name, picks the request shape and SOAPAction. All state
 * is inherited, starting with the Url set in the constructor.
 */
namespace GarsaVik {
    using Microsoft.VisualBasic;
    using System;
    using System.Diagnostics;
    using System.Xml.Serialization;
    using System.ComponentModel;
    using System.Web.Services;
    using System.Web.Services.Protocols;
    /// <summary>
    /// The attributes on this class work as follows. DebuggerStepThrough makes the debugger step
    /// over these members instead of into them. DesignerCategory("code") makes Visual Studio open
    /// the class in the code editor, not the component designer. WebServiceBinding names the
    /// ocrmsoapBinding binding that every SoapRpcMethod attribute below belongs to. The SoapInclude
    /// list registers each listed detail type with the SOAP serializer, so values of those types
    /// can be written and read wherever they appear in an encoded message.
    /// </summary>
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Web.Services.WebServiceBindingAttribute(Name="ocrmsoapBinding", Namespace="http://localhost/soap/ocrmsoap")]
    [System.Xml.Serialization.SoapIncludeAttribute(typeof(contact_detail))]
    [System.Xml.Serialization.SoapIncludeAttribute(typeof(task_detail))]
    [System.Xml.Serialization.SoapIncludeAttribute(typeof(clndrdetail))]
    [System.Xml.Serialization.SoapIncludeAttribute(typeof(taskdetail))]
    [System.Xml.Serialization.SoapIncludeAttribute(typeof(calendar_detail))]
    [System.Xml.Serialization.SoapIncludeAttribute(typeof(contactdetail))]
    [System.Xml.Serialization.SoapIncludeAttribute(typeof(projectdetail))]
    [System.Xml.Serialization.SoapIncludeAttribute(typeof(quotedetail))]
    [System.Xml.Serialization.SoapIncludeAttribute(typeof(salesorderdetail))]
    [System.Xml.Serialization.SoapIncludeAttribute(typeof(invoicedetail))]
    [System.Xml.Serialization.SoapIncludeAttribute(typeof(purchaseorderdetail))]
    [System.Xml.Serialization.SoapIncludeAttribute(typeof(KBase_product))]
    [System.Xml.Serialization.SoapIncludeAttribute(typeof(KBase_faq))]
    public class ocrmsoap : System.Web.Services.Protocols.SoapHttpClientProtocol {
        
        /// <summary>
        /// Sets the one endpoint that every request in this class is posted to. The SOAPAction
        /// strings in the method attributes are fixed text and do not follow a later change to Url.
        /// Pointing the proxy at another server therefore means assigning Url after construction,
        /// while the SOAPAction headers stay exactly as written below.
        /// </summary>
        public ocrmsoap() {
            // Url is an inherited property, and no other member of this class reads or writes it.
            // Each Invoke and BeginInvoke uses whatever value it holds at the moment the call is
            // made, so changing it between calls redirects the later ones.
            this.Url = "http://localhost/cynobex_pm/contactserialize.php";
        }
        
        /// <summary>
        /// Makes this an RPC-style operation. The request wrapper element takes the operation's
        /// name in RequestNamespace, and the reply is read from a part called return, as the next
        /// attribute declares. The namespaces and the return name must match the server's messages
        /// or the reply cannot be decoded.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/MarkInvoiceDownloaded", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string MarkInvoiceDownloaded(string id, string date) {
            // id and date both go as plain strings in this order. date is not parsed or formatted
            // on the client, so the caller decides the exact text the server receives.
            object[] results = this.Invoke("MarkInvoiceDownloaded", new object[] {
                        id,
                        date});
            // Invoke returns one slot for the return value followed by one per out or ref
            // parameter. This operation has none of the latter, so index 0 is the whole answer. A
            // nil reply decodes to null, and the string cast passes null through unchanged.
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Starts the same request as MarkInvoiceDownloaded without waiting. The call returns once
        /// the request is under way, and callback may be null. asyncState comes back as the
        /// IAsyncResult's AsyncState, which lets one callback serve several calls.
        /// </summary>
        public System.IAsyncResult BeginMarkInvoiceDownloaded(string id, string date, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("MarkInvoiceDownloaded", new object[] {
                        id,
                        date}, callback, asyncState);
        }
        
        /// <summary>
        /// Must receive the IAsyncResult that BeginMarkInvoiceDownloaded returned. A result from
        /// another operation's Begin method yields that operation's reply, and the cast below then
        /// throws InvalidCastException whenever that reply is not a string.
        /// </summary>
        public string EndMarkInvoiceDownloaded(System.IAsyncResult asyncResult) {
            // EndInvoke blocks if the request is still running. It rethrows here any failure the
            // request met, such as a SoapException for a server fault or a WebException for a
            // transport error, so the caller's try block belongs around the End call rather than
            // the Begin call.
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// The credentials travel as two encoded string parameters inside the request body, in the
        /// order user_name then password. The single string reply is not inspected here; what it
        /// carries is left to the caller.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/create_session", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string create_session(string user_name, string password) {
            // The array order decides which parameter name each value is written under. Swapping
            // these two would send the password as user_name without any client-side error.
            object[] results = this.Invoke("create_session", new object[] {
                        user_name,
                        password});
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// The request is built from create_session's metadata, because the operation name string
        /// is what BeginInvoke looks up. The parameter names of this Begin method never reach the
        /// wire; only their positions do.
        /// </summary>
        public System.IAsyncResult Begincreate_session(string user_name, string password, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("create_session", new object[] {
                        user_name,
                        password}, callback, asyncState);
        }
        
        /// <summary>
        /// A server fault raised by the request started in Begincreate_session surfaces here as an
        /// exception, not in the Begin call or the callback. The callback should therefore call
        /// this method inside its own exception handling.
        /// </summary>
        public string Endcreate_session(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Takes only user_name. Nothing in this class keeps the value create_session returned, so
        /// the caller carries any session data between the two calls itself.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/end_session", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string end_session(string user_name) {
            object[] results = this.Invoke("end_session", new object[] {
                        user_name});
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// A one-element argument array. The request differs from end_session's blocking form only
        /// in that it runs asynchronously.
        /// </summary>
        public System.IAsyncResult Beginend_session(string user_name, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("end_session", new object[] {
                        user_name}, callback, asyncState);
        }
        
        /// <summary>
        /// Casts the single returned part to string. A nil reply arrives as null and should be
        /// checked before use.
        /// </summary>
        public string Endend_session(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// This is the widest create call in the class, at twenty-four string parameters. All of
        /// them are encoded by position against this method's parameter list, so the argument order
        /// at a call site must match this signature exactly.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/create_contact", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string create_contact(string user_name, string first_name, string last_name, string email_address, string account_name, string salutation, string title, string phone_mobile, string reports_to, string primary_address_street, string primary_address_city, string primary_address_state, string primary_address_postalcode, string primary_address_country, string alt_address_city, string alt_address_street, string alt_address_state, string alt_address_postalcode, string alt_address_country, string office_phone, string home_phone, string fax, string department, string description) {
            // The alternate address goes city before street, the reverse of the primary address a
            // few entries earlier. Since values bind by position, a caller that assumes the
            // primary order silently moves text between the two fields.
            object[] results = this.Invoke("create_contact", new object[] {
                        user_name,
                        first_name,
                        last_name,
                        email_address,
                        account_name,
                        salutation,
                        title,
                        phone_mobile,
                        reports_to,
                        primary_address_street,
                        primary_address_city,
                        primary_address_state,
                        primary_address_postalcode,
                        primary_address_country,
                        alt_address_city,
                        alt_address_street,
                        alt_address_state,
                        alt_address_postalcode,
                        alt_address_country,
                        office_phone,
                        home_phone,
                        fax,
                        department,
                        description});
            // Only the string return part is read. No out values exist for create_contact, so the
            // results array has length 1.
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Repeats create_contact's twenty-four parameters, then the callback and state. The object
        /// array below must list them in the same order as the array in create_contact, because
        /// both are matched against create_contact's parameter names.
        /// </summary>
        public System.IAsyncResult Begincreate_contact(string user_name, string first_name, string last_name, string email_address, string account_name, string salutation, string title, string phone_mobile, string reports_to, string primary_address_street, string primary_address_city, string primary_address_state, string primary_address_postalcode, string primary_address_country, string alt_address_city, string alt_address_street, string alt_address_state, string alt_address_postalcode, string alt_address_country, string office_phone, string home_phone, string fax, string department, string description, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("create_contact", new object[] {
                        user_name,
                        first_name,
                        last_name,
                        email_address,
                        account_name,
                        salutation,
                        title,
                        phone_mobile,
                        reports_to,
                        primary_address_street,
                        primary_address_city,
                        primary_address_state,
                        primary_address_postalcode,
                        primary_address_country,
                        alt_address_city,
                        alt_address_street,
                        alt_address_state,
                        alt_address_postalcode,
                        alt_address_country,
                        office_phone,
                        home_phone,
                        fax,
                        department,
                        description}, callback, asyncState);
        }
        
        /// <summary>
        /// Waits for the create_contact request and returns its string reply. Any SOAP fault from
        /// that request is thrown here.
        /// </summary>
        public string Endcreate_contact(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Sends user_name and password, as create_session does, but under its own operation name
        /// and SOAPAction. The server tells the two apart only by name.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/get_version", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string get_version(string user_name, string password) {
            object[] results = this.Invoke("get_version", new object[] {
                        user_name,
                        password});
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// An asynchronous form with the same two string arguments as get_version, followed by the
        /// standard callback and state pair.
        /// </summary>
        public System.IAsyncResult Beginget_version(string user_name, string password, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("get_version", new object[] {
                        user_name,
                        password}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the string reply of the get_version call started earlier. A nil reply comes back
        /// as null.
        /// </summary>
        public string Endget_version(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// The reply is decoded as an array of contact_detail, one of the types registered by
        /// SoapInclude on this class. The element type differs from contactdetail, which
        /// SearchContactsByEmail returns, and the two types are not interchangeable.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/contact_by_email", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public contact_detail[] contact_by_email(string user_name, string email_address) {
            object[] results = this.Invoke("contact_by_email", new object[] {
                        user_name,
                        email_address});
            // The cast yields null when the server returns nil instead of an array, so callers
            // should check for null before reading Length or iterating. An empty array decodes to
            // length 0, not null.
            return ((contact_detail[])(results[0]));
        }
        
        /// <summary>
        /// Carries user_name then email_address. It is matched against contact_by_email's parameter
        /// names because the operation name string is the same.
        /// </summary>
        public System.IAsyncResult Begincontact_by_email(string user_name, string email_address, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("contact_by_email", new object[] {
                        user_name,
                        email_address}, callback, asyncState);
        }
        
        /// <summary>
        /// Casts to contact_detail[]. Pairing this with an IAsyncResult from an operation that
        /// returns another type throws InvalidCastException.
        /// </summary>
        public contact_detail[] Endcontact_by_email(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((contact_detail[])(results[0]));
        }
        
        /// <summary>
        /// Returns a user_array, a complex type decoded from the encoded reply. Unlike the
        /// string-returning operations, the reply is an object built by the serializer from the
        /// response part named return.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/authenticate_user", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public user_array authenticate_user(string user_name, string password) {
            object[] results = this.Invoke("authenticate_user", new object[] {
                        user_name,
                        password});
            // The cast is to the single user_array type, not an array of it. The response part
            // must decode to exactly that class for the cast to succeed.
            return ((user_array)(results[0]));
        }
        
        /// <summary>
        /// The same credentials pair as authenticate_user, sent without blocking. The decoded
        /// user_array becomes available only through Endauthenticate_user.
        /// </summary>
        public System.IAsyncResult Beginauthenticate_user(string user_name, string password, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("authenticate_user", new object[] {
                        user_name,
                        password}, callback, asyncState);
        }
        
        /// <summary>
        /// Blocks until the authenticate_user reply is in, then casts it to user_array. A transport
        /// or server failure is rethrown here.
        /// </summary>
        public user_array Endauthenticate_user(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((user_array)(results[0]));
        }
        
        /// <summary>
        /// Takes three strings, with id placed before user_name and password. It returns the same
        /// user_array type as authenticate_user and update_login_details.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/change_password", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public user_array change_password(string id, string user_name, string password) {
            // Three values in signature order. Passing null for any of them sends a nil element
            // rather than leaving the element out.
            object[] results = this.Invoke("change_password", new object[] {
                        id,
                        user_name,
                        password});
            return ((user_array)(results[0]));
        }
        
        /// <summary>
        /// id, user_name and password stay in the same order as in change_password. Both methods
        /// build the request from change_password's parameter names.
        /// </summary>
        public System.IAsyncResult Beginchange_password(string id, string user_name, string password, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("change_password", new object[] {
                        id,
                        user_name,
                        password}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the user_array decoded for the change_password request started by
        /// Beginchange_password.
        /// </summary>
        public user_array Endchange_password(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((user_array)(results[0]));
        }
        
        /// <summary>
        /// Eight strings, with title and description first and the numeric-looking priority,
        /// severity, parent_id and product_id also sent as text. No number conversion happens on
        /// the client. The reply is a tickets_list_array rather than a plain string.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/create_ticket", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public tickets_list_array create_ticket(string title, string description, string priority, string severity, string category, string user_name, string parent_id, string product_id) {
            // user_name sits sixth here, not first as in most other operations in this class. A
            // caller that copies the usual leading-user_name pattern sends every value under the
            // wrong name.
            object[] results = this.Invoke("create_ticket", new object[] {
                        title,
                        description,
                        priority,
                        severity,
                        category,
                        user_name,
                        parent_id,
                        product_id});
            return ((tickets_list_array)(results[0]));
        }
        
        /// <summary>
        /// The array below must keep create_ticket's order, with user_name sixth, because positions
        /// map to create_ticket's parameter names.
        /// </summary>
        public System.IAsyncResult Begincreate_ticket(string title, string description, string priority, string severity, string category, string user_name, string parent_id, string product_id, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("create_ticket", new object[] {
                        title,
                        description,
                        priority,
                        severity,
                        category,
                        user_name,
                        parent_id,
                        product_id}, callback, asyncState);
        }
        
        /// <summary>
        /// Casts the reply of the create_ticket request to tickets_list_array. That type is shared
        /// with get_tickets_list and get_tickets_columns.
        /// </summary>
        public tickets_list_array Endcreate_ticket(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((tickets_list_array)(results[0]));
        }
        
        /// <summary>
        /// Sends user_name then id, the reverse of operations such as delete_contact, which put
        /// user_name first and id second under those same two names. Here the id goes second as
        /// well, but callers moving between the two should check the names, not the positions.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/get_tickets_list", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public tickets_list_array get_tickets_list(string user_name, string id) {
            // Both arguments are strings, so an id held as a number must be converted by the
            // caller before the call.
            object[] results = this.Invoke("get_tickets_list", new object[] {
                        user_name,
                        id});
            return ((tickets_list_array)(results[0]));
        }
        
        /// <summary>
        /// Same two arguments as get_tickets_list, started asynchronously. The callback is invoked
        /// once the reply or an error is in.
        /// </summary>
        public System.IAsyncResult Beginget_tickets_list(string user_name, string id, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("get_tickets_list", new object[] {
                        user_name,
                        id}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the tickets_list_array for the get_tickets_list request. This End method and the
        /// one for create_ticket cast to the same type, so a mixed-up IAsyncResult does not throw
        /// here and silently returns the other reply.
        /// </summary>
        public tickets_list_array Endget_tickets_list(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((tickets_list_array)(results[0]));
        }
        
        /// <summary>
        /// Takes only an id and returns a ticket_comments_array. No user name accompanies the
        /// request.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/get_ticket_comments", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public ticket_comments_array get_ticket_comments(string id) {
            object[] results = this.Invoke("get_ticket_comments", new object[] {
                        id});
            return ((ticket_comments_array)(results[0]));
        }
        
        /// <summary>
        /// Asynchronous form of get_ticket_comments; the single id is wrapped in a one-element
        /// array.
        /// </summary>
        public System.IAsyncResult Beginget_ticket_comments(string id, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("get_ticket_comments", new object[] {
                        id}, callback, asyncState);
        }
        
        /// <summary>
        /// Casts the get_ticket_comments reply to ticket_comments_array; a nil reply becomes null.
        /// </summary>
        public ticket_comments_array Endget_ticket_comments(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((ticket_comments_array)(results[0]));
        }
        
        /// <summary>
        /// Takes a single string id and returns a combo_values_array. The id's meaning is decided
        /// by the server, not checked here.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/get_combo_values", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public combo_values_array get_combo_values(string id) {
            object[] results = this.Invoke("get_combo_values", new object[] {
                        id});
            return ((combo_values_array)(results[0]));
        }
        
        /// <summary>
        /// Starts get_combo_values with its one argument. asyncState is handed back unchanged
        /// through the IAsyncResult.
        /// </summary>
        public System.IAsyncResult Beginget_combo_values(string id, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("get_combo_values", new object[] {
                        id}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the combo_values_array from the get_combo_values request; failures surface here.
        /// </summary>
        public combo_values_array Endget_combo_values(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((combo_values_array)(results[0]));
        }
        
        /// <summary>
        /// Returns a KBase_array for one id. The SoapInclude entries for KBase_product and
        /// KBase_faq let the serializer read items of those types inside the reply.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/get_KBase_details", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public KBase_array get_KBase_details(string id) {
            object[] results = this.Invoke("get_KBase_details", new object[] {
                        id});
            // The cast is to KBase_array, the same type save_faq_comment returns.
            return ((KBase_array)(results[0]));
        }
        
        /// <summary>
        /// Asynchronous form of get_KBase_details with its single id.
        /// </summary>
        public System.IAsyncResult Beginget_KBase_details(string id, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("get_KBase_details", new object[] {
                        id}, callback, asyncState);
        }
        
        /// <summary>
        /// Waits for and returns the KBase_array reply. An IAsyncResult from save_faq_comment would
        /// also pass this cast, since both operations return KBase_array.
        /// </summary>
        public KBase_array Endget_KBase_details(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((KBase_array)(results[0]));
        }
        
        /// <summary>
        /// Eleven strings with no user name. Unlike the contact methods, the names here are short,
        /// such as firstname and county, and those exact names become the request's parameter
        /// names.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/create_lead_from_webform", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string create_lead_from_webform(string firstname, string lastname, string email, string phone, string company, string country, string description, string street, string city, string county, string postcode) {
            // The order runs firstname, lastname, email, phone, company, country, description,
            // then street, city, county, postcode. country and description sit before the street
            // fields, so the address is not contiguous.
            object[] results = this.Invoke("create_lead_from_webform", new object[] {
                        firstname,
                        lastname,
                        email,
                        phone,
                        company,
                        country,
                        description,
                        street,
                        city,
                        county,
                        postcode});
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// The eleven values must follow create_lead_from_webform's order, since the request is
        /// built from that method's parameters.
        /// </summary>
        public System.IAsyncResult Begincreate_lead_from_webform(string firstname, string lastname, string email, string phone, string company, string country, string description, string street, string city, string county, string postcode, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("create_lead_from_webform", new object[] {
                        firstname,
                        lastname,
                        email,
                        phone,
                        company,
                        country,
                        description,
                        street,
                        city,
                        county,
                        postcode}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the string reply of the create_lead_from_webform request.
        /// </summary>
        public string Endcreate_lead_from_webform(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Sends faqid then comments, and receives a KBase_array rather than a status string, so
        /// the reply is a decoded object.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/save_faq_comment", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public KBase_array save_faq_comment(string faqid, string comments) {
            object[] results = this.Invoke("save_faq_comment", new object[] {
                        faqid,
                        comments});
            // A nil reply leaves the cast result null. Callers should not assume a KBase_array is
            // always returned.
            return ((KBase_array)(results[0]));
        }
        
        /// <summary>
        /// faqid and comments in the same order as save_faq_comment, started without blocking.
        /// </summary>
        public System.IAsyncResult Beginsave_faq_comment(string faqid, string comments, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("save_faq_comment", new object[] {
                        faqid,
                        comments}, callback, asyncState);
        }
        
        /// <summary>
        /// Casts the save_faq_comment reply to KBase_array once the request completes.
        /// </summary>
        public KBase_array Endsave_faq_comment(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((KBase_array)(results[0]));
        }
        
        /// <summary>
        /// Four strings: ticketid, ownerid, createdtime and comments. createdtime is text, so its
        /// format is set by the caller rather than by DateTime encoding. The reply type is
        /// ticket_update_comment_array.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/update_ticket_comment", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public ticket_update_comment_array update_ticket_comment(string ticketid, string ownerid, string createdtime, string comments) {
            // The array order matches the signature, and the four values go under these parameter
            // names in that order.
            object[] results = this.Invoke("update_ticket_comment", new object[] {
                        ticketid,
                        ownerid,
                        createdtime,
                        comments});
            return ((ticket_update_comment_array)(results[0]));
        }
        
        /// <summary>
        /// Mirrors update_ticket_comment's four-argument order; the callback receives the
        /// IAsyncResult when the reply arrives.
        /// </summary>
        public System.IAsyncResult Beginupdate_ticket_comment(string ticketid, string ownerid, string createdtime, string comments, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("update_ticket_comment", new object[] {
                        ticketid,
                        ownerid,
                        createdtime,
                        comments}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the ticket_update_comment_array for the update_ticket_comment request.
        /// </summary>
        public ticket_update_comment_array Endupdate_ticket_comment(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((ticket_update_comment_array)(results[0]));
        }
        
        /// <summary>
        /// Only a ticketid is sent; no user name or credentials are part of this request.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/close_current_ticket", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string close_current_ticket(string ticketid) {
            object[] results = this.Invoke("close_current_ticket", new object[] {
                        ticketid});
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Asynchronous close_current_ticket, carrying the single ticketid.
        /// </summary>
        public System.IAsyncResult Beginclose_current_ticket(string ticketid, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("close_current_ticket", new object[] {
                        ticketid}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the string reply once the close_current_ticket request finishes, and throws any
        /// fault it raised.
        /// </summary>
        public string Endclose_current_ticket(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Sends id and flag as strings and returns a user_array. Any boolean meaning of flag must
        /// already be written out as text by the caller.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/update_login_details", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public user_array update_login_details(string id, string flag) {
            object[] results = this.Invoke("update_login_details", new object[] {
                        id,
                        flag});
            // Casts to user_array, the same type used by authenticate_user and change_password.
            return ((user_array)(results[0]));
        }
        
        /// <summary>
        /// id then flag, matched against update_login_details' parameter names.
        /// </summary>
        public System.IAsyncResult Beginupdate_login_details(string id, string flag, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("update_login_details", new object[] {
                        id,
                        flag}, callback, asyncState);
        }
        
        /// <summary>
        /// Waits for the update_login_details reply and casts it to user_array.
        /// </summary>
        public user_array Endupdate_login_details(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((user_array)(results[0]));
        }
        
        /// <summary>
        /// Takes a single email string with no user name or password alongside it.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/send_mail_for_password", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string send_mail_for_password(string email) {
            object[] results = this.Invoke("send_mail_for_password", new object[] {
                        email});
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Asynchronous form of send_mail_for_password with its one email argument.
        /// </summary>
        public System.IAsyncResult Beginsend_mail_for_password(string email, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("send_mail_for_password", new object[] {
                        email}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the string reply of send_mail_for_password; a nil reply becomes null.
        /// </summary>
        public string Endsend_mail_for_password(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Sends a single name and, like contact_by_email, returns contact_detail[]. Unlike
        /// contact_by_email, no user_name accompanies the request.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/contact_by_search", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public contact_detail[] contact_by_search(string name) {
            object[] results = this.Invoke("contact_by_search", new object[] {
                        name});
            // The array cast passes null through, so an absent result must be told apart from an
            // empty array by the caller.
            return ((contact_detail[])(results[0]));
        }
        
        /// <summary>
        /// One-argument asynchronous form of contact_by_search.
        /// </summary>
        public System.IAsyncResult Begincontact_by_search(string name, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("contact_by_search", new object[] {
                        name}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the contact_detail[] decoded for the contact_by_search request.
        /// </summary>
        public contact_detail[] Endcontact_by_search(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((contact_detail[])(results[0]));
        }
        
        /// <summary>
        /// Twenty-eight strings, four more than create_contact. id comes second, and other_phone,
        /// birthdate, assistant_name and assistant_phone appear where create_contact has
        /// description. birthdate is a plain string, so no date encoding is applied.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/update_contact", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string update_contact(string user_name, string id, string first_name, string last_name, string email_address, string account_name, string salutation, string title, string phone_mobile, string reports_to, string primary_address_street, string primary_address_city, string primary_address_state, string primary_address_postalcode, string primary_address_country, string alt_address_city, string alt_address_street, string alt_address_state, string alt_address_postalcode, string alt_address_country, string office_phone, string home_phone, string other_phone, string fax, string department, string birthdate, string assistant_name, string assistant_phone) {
            // As in create_contact, the alternate address lists city before street. other_phone is
            // inserted between home_phone and fax, so the tail of this array differs from
            // create_contact's even where the names match.
            object[] results = this.Invoke("update_contact", new object[] {
                        user_name,
                        id,
                        first_name,
                        last_name,
                        email_address,
                        account_name,
                        salutation,
                        title,
                        phone_mobile,
                        reports_to,
                        primary_address_street,
                        primary_address_city,
                        primary_address_state,
                        primary_address_postalcode,
                        primary_address_country,
                        alt_address_city,
                        alt_address_street,
                        alt_address_state,
                        alt_address_postalcode,
                        alt_address_country,
                        office_phone,
                        home_phone,
                        other_phone,
                        fax,
                        department,
                        birthdate,
                        assistant_name,
                        assistant_phone});
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// The Begin form must list the same twenty-eight values in update_contact's order, or
        /// every value after the first difference is sent under the wrong name.
        /// </summary>
        public System.IAsyncResult Beginupdate_contact(string user_name, string id, string first_name, string last_name, string email_address, string account_name, string salutation, string title, string phone_mobile, string reports_to, string primary_address_street, string primary_address_city, string primary_address_state, string primary_address_postalcode, string primary_address_country, string alt_address_city, string alt_address_street, string alt_address_state, string alt_address_postalcode, string alt_address_country, string office_phone, string home_phone, string other_phone, string fax, string department, string birthdate, string assistant_name, string assistant_phone, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("update_contact", new object[] {
                        user_name,
                        id,
                        first_name,
                        last_name,
                        email_address,
                        account_name,
                        salutation,
                        title,
                        phone_mobile,
                        reports_to,
                        primary_address_street,
                        primary_address_city,
                        primary_address_state,
                        primary_address_postalcode,
                        primary_address_country,
                        alt_address_city,
                        alt_address_street,
                        alt_address_state,
                        alt_address_postalcode,
                        alt_address_country,
                        office_phone,
                        home_phone,
                        other_phone,
                        fax,
                        department,
                        birthdate,
                        assistant_name,
                        assistant_phone}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the update_contact reply string once the request completes.
        /// </summary>
        public string Endupdate_contact(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Thirty-eight strings, the longest parameter list in the class. salutation comes before
        /// the names here, unlike update_contact. donotcall and emailoptout are strings, so flag
        /// values go as whatever text the caller supplies.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/bravalin_update_contact", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string bravalin_update_contact(string user_name, string id, string salutation, string first_name, string last_name, string office_phone, string phone_mobile, string account_name, string account_email, string home_phone, string other_phone, string title, string fax, string department, string birthdate, string email_address, string assistant_name, string assistant_phone, string yahooid, string donotcall, string emailoptout, string assigned_user_id, string primary_address_street, string primary_address_city, string primary_address_state, string primary_address_postalcode, string primary_address_country, string alt_address_city, string alt_address_street, string alt_address_state, string alt_address_postalcode, string alt_address_country, string description, string login, string password, string externalid, string cyexternalid, string contacttype) {
            // login, password, externalid, cyexternalid and contacttype close the list after
            // description. These last five are easiest to misplace when fields are added.
            object[] results = this.Invoke("bravalin_update_contact", new object[] {
                        user_name,
                        id,
                        salutation,
                        first_name,
                        last_name,
                        office_phone,
                        phone_mobile,
                        account_name,
                        account_email,
                        home_phone,
                        other_phone,
                        title,
                        fax,
                        department,
                        birthdate,
                        email_address,
                        assistant_name,
                        assistant_phone,
                        yahooid,
                        donotcall,
                        emailoptout,
                        assigned_user_id,
                        primary_address_street,
                        primary_address_city,
                        primary_address_state,
                        primary_address_postalcode,
                        primary_address_country,
                        alt_address_city,
                        alt_address_street,
                        alt_address_state,
                        alt_address_postalcode,
                        alt_address_country,
                        description,
                        login,
                        password,
                        externalid,
                        cyexternalid,
                        contacttype});
            // The string reply is returned untouched; its content is not interpreted by this
            // class.
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// The 38 arguments must match bravalin_update_contact exactly; a shift of one position sends
        /// every later field under the wrong name.
        /// </summary>
        public System.IAsyncResult Beginocrm_update_contact(string user_name, string id, string salutation, string first_name, string last_name, string office_phone, string phone_mobile, string account_name, string account_email, string home_phone, string other_phone, string title, string fax, string department, string birthdate, string email_address, string assistant_name, string assistant_phone, string yahooid, string donotcall, string emailoptout, string assigned_user_id, string primary_address_street, string primary_address_city, string primary_address_state, string primary_address_postalcode, string primary_address_country, string alt_address_city, string alt_address_street, string alt_address_state, string alt_address_postalcode, string alt_address_country, string description, string login, string password, string externalid, string cyexternalid, string contacttype, System.AsyncCallback callback, object asyncState) {
            // The operation name is bravalin_update_contact, so this request carries that method's
            // SOAPAction and parameter names. The ocrm in this Begin method's own name never
            // reaches the server.
            return this.BeginInvoke("bravalin_update_contact", new object[] {
                        user_name,
                        id,
                        salutation,
                        first_name,
                        last_name,
                        office_phone,
                        phone_mobile,
                        account_name,
                        account_email,
                        home_phone,
                        other_phone,
                        title,
                        fax,
                        department,
                        birthdate,
                        email_address,
                        assistant_name,
                        assistant_phone,
                        yahooid,
                        donotcall,
                        emailoptout,
                        assigned_user_id,
                        primary_address_street,
                        primary_address_city,
                        primary_address_state,
                        primary_address_postalcode,
                        primary_address_country,
                        alt_address_city,
                        alt_address_street,
                        alt_address_state,
                        alt_address_postalcode,
                        alt_address_country,
                        description,
                        login,
                        password,
                        externalid,
                        cyexternalid,
                        contacttype}, callback, asyncState);
        }
        
        /// <summary>
        /// Casts the reply of the bravalin_update_contact request started by
        /// Beginocrm_update_contact. The two halves carry the ocrm name while the wire operation is
        /// bravalin_update_contact.
        /// </summary>
        public string Endocrm_update_contact(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Takes exactly the same 38 parameters, in the same order, as bravalin_update_contact; only
        /// the operation name and the SOAPAction differ. A change to one list has to be mirrored in
        /// the other for callers to stay interchangeable between the two.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/bravalin_update_contact_no_company", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string bravalin_update_contact_no_company(string user_name, string id, string salutation, string first_name, string last_name, string office_phone, string phone_mobile, string account_name, string account_email, string home_phone, string other_phone, string title, string fax, string department, string birthdate, string email_address, string assistant_name, string assistant_phone, string yahooid, string donotcall, string emailoptout, string assigned_user_id, string primary_address_street, string primary_address_city, string primary_address_state, string primary_address_postalcode, string primary_address_country, string alt_address_city, string alt_address_street, string alt_address_state, string alt_address_postalcode, string alt_address_country, string description, string login, string password, string externalid, string cyexternalid, string contacttype) {
            // The operation name passed here is the only thing that routes the request to
            // bravalin_update_contact_no_company instead of bravalin_update_contact.
            object[] results = this.Invoke("bravalin_update_contact_no_company", new object[] {
                        user_name,
                        id,
                        salutation,
                        first_name,
                        last_name,
                        office_phone,
                        phone_mobile,
                        account_name,
                        account_email,
                        home_phone,
                        other_phone,
                        title,
                        fax,
                        department,
                        birthdate,
                        email_address,
                        assistant_name,
                        assistant_phone,
                        yahooid,
                        donotcall,
                        emailoptout,
                        assigned_user_id,
                        primary_address_street,
                        primary_address_city,
                        primary_address_state,
                        primary_address_postalcode,
                        primary_address_country,
                        alt_address_city,
                        alt_address_street,
                        alt_address_state,
                        alt_address_postalcode,
                        alt_address_country,
                        description,
                        login,
                        password,
                        externalid,
                        cyexternalid,
                        contacttype});
            // The reply is a single string, as with bravalin_update_contact.
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Sends bravalin_update_contact_no_company, despite the ocrm name. Its metadata, and so
        /// its parameter names and SOAPAction, come from that method.
        /// </summary>
        public System.IAsyncResult Beginocrm_update_contact_no_company(string user_name, string id, string salutation, string first_name, string last_name, string office_phone, string phone_mobile, string account_name, string account_email, string home_phone, string other_phone, string title, string fax, string department, string birthdate, string email_address, string assistant_name, string assistant_phone, string yahooid, string donotcall, string emailoptout, string assigned_user_id, string primary_address_street, string primary_address_city, string primary_address_state, string primary_address_postalcode, string primary_address_country, string alt_address_city, string alt_address_street, string alt_address_state, string alt_address_postalcode, string alt_address_country, string description, string login, string password, string externalid, string cyexternalid, string contacttype, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("bravalin_update_contact_no_company", new object[] {
                        user_name,
                        id,
                        salutation,
                        first_name,
                        last_name,
                        office_phone,
                        phone_mobile,
                        account_name,
                        account_email,
                        home_phone,
                        other_phone,
                        title,
                        fax,
                        department,
                        birthdate,
                        email_address,
                        assistant_name,
                        assistant_phone,
                        yahooid,
                        donotcall,
                        emailoptout,
                        assigned_user_id,
                        primary_address_street,
                        primary_address_city,
                        primary_address_state,
                        primary_address_postalcode,
                        primary_address_country,
                        alt_address_city,
                        alt_address_street,
                        alt_address_state,
                        alt_address_postalcode,
                        alt_address_country,
                        description,
                        login,
                        password,
                        externalid,
                        cyexternalid,
                        contacttype}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the string reply of the bravalin_update_contact_no_company request.
        /// </summary>
        public string Endocrm_update_contact_no_company(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Twenty-nine strings for a company. The billing block comes before the shipping block,
        /// each as street, city, state, postcode, country. numemployees, revenue and rating are
        /// sent as text, with no numeric conversion on the client.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/bravalin_update_company", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string bravalin_update_company(string user_name, string id, string name, string phone, string website, string fax, string tickersymbol, string phone2, string email, string numemployees, string email2, string ownership, string rating, string industry, string siccode, string type, string revenue, string bill_street, string bill_city, string bill_state, string bill_postcode, string bill_country, string ship_street, string ship_city, string ship_state, string ship_postcode, string ship_country, string description, string externalid) {
            // The parameter called type is sent under that name. Like every other value here, it
            // binds by position, so this order must stay in step with the Begin form below.
            object[] results = this.Invoke("bravalin_update_company", new object[] {
                        user_name,
                        id,
                        name,
                        phone,
                        website,
                        fax,
                        tickersymbol,
                        phone2,
                        email,
                        numemployees,
                        email2,
                        ownership,
                        rating,
                        industry,
                        siccode,
                        type,
                        revenue,
                        bill_street,
                        bill_city,
                        bill_state,
                        bill_postcode,
                        bill_country,
                        ship_street,
                        ship_city,
                        ship_state,
                        ship_postcode,
                        ship_country,
                        description,
                        externalid});
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Builds a bravalin_update_company request; the ocrm name is local to this proxy.
        /// </summary>
        public System.IAsyncResult Beginocrm_update_company(string user_name, string id, string name, string phone, string website, string fax, string tickersymbol, string phone2, string email, string numemployees, string email2, string ownership, string rating, string industry, string siccode, string type, string revenue, string bill_street, string bill_city, string bill_state, string bill_postcode, string bill_country, string ship_street, string ship_city, string ship_state, string ship_postcode, string ship_country, string description, string externalid, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("bravalin_update_company", new object[] {
                        user_name,
                        id,
                        name,
                        phone,
                        website,
                        fax,
                        tickersymbol,
                        phone2,
                        email,
                        numemployees,
                        email2,
                        ownership,
                        rating,
                        industry,
                        siccode,
                        type,
                        revenue,
                        bill_street,
                        bill_city,
                        bill_state,
                        bill_postcode,
                        bill_country,
                        ship_street,
                        ship_city,
                        ship_state,
                        ship_postcode,
                        ship_country,
                        description,
                        externalid}, callback, asyncState);
        }
        
        /// <summary>
        /// Waits for the bravalin_update_company request and returns its string reply.
        /// </summary>
        public string Endocrm_update_company(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Sends user_name then id, both as strings, under the delete_contact operation.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/delete_contact", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string delete_contact(string user_name, string id) {
            object[] results = this.Invoke("delete_contact", new object[] {
                        user_name,
                        id});
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Asynchronous delete_contact. The request is only started here, so its outcome is known
        /// only after Enddelete_contact.
        /// </summary>
        public System.IAsyncResult Begindelete_contact(string user_name, string id, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("delete_contact", new object[] {
                        user_name,
                        id}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the delete_contact reply and rethrows any server fault.
        /// </summary>
        public string Enddelete_contact(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Nine strings, with start_date, date_modified and date_due all as text. No date encoding
        /// applies, in contrast to update_task, which sends date_due as a DateTime.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/create_task", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string create_task(string user_name, string start_date, string date_modified, string name, string status, string priority, string description, string date_due, string contact_name) {
            // user_name comes first and contact_name last. date_modified sits between start_date
            // and name, a slot that update_task fills with id instead.
            object[] results = this.Invoke("create_task", new object[] {
                        user_name,
                        start_date,
                        date_modified,
                        name,
                        status,
                        priority,
                        description,
                        date_due,
                        contact_name});
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Same nine strings in create_task's order, started asynchronously.
        /// </summary>
        public System.IAsyncResult Begincreate_task(string user_name, string start_date, string date_modified, string name, string status, string priority, string description, string date_due, string contact_name, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("create_task", new object[] {
                        user_name,
                        start_date,
                        date_modified,
                        name,
                        status,
                        priority,
                        description,
                        date_due,
                        contact_name}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the create_task reply once the request completes.
        /// </summary>
        public string Endcreate_task(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Three strings in the order user_name, module_name, action. The string reply is not
        /// turned into a boolean here, so the caller interprets it.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/authorize_module", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string authorize_module(string user_name, string module_name, string action) {
            // Order matters: action is last. Swapping module_name and action would still send
            // valid strings under the wrong names.
            object[] results = this.Invoke("authorize_module", new object[] {
                        user_name,
                        module_name,
                        action});
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Asynchronous authorize_module with the same three arguments.
        /// </summary>
        public System.IAsyncResult Beginauthorize_module(string user_name, string module_name, string action, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("authorize_module", new object[] {
                        user_name,
                        module_name,
                        action}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns authorize_module's string reply; failures are thrown here.
        /// </summary>
        public string Endauthorize_module(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// date_due is a DateTime marked with the SOAP date data type, so only its year, month and
        /// day are written and any time of day is dropped. For example, a value at 17:45 on some
        /// day is sent as that day alone. start_date stays a plain string.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/update_task", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string update_task(string user_name, string id, string start_date, string name, string status, string priority, string description, [System.Xml.Serialization.SoapElementAttribute(DataType="date")] System.DateTime date_due, string contact_name) {
            // date_due is boxed into the object array. As a value type it can never be null, so
            // the caller must always supply a real date for it.
            object[] results = this.Invoke("update_task", new object[] {
                        user_name,
                        id,
                        start_date,
                        name,
                        status,
                        priority,
                        description,
                        date_due,
                        contact_name});
            // Returns the string reply; unlike date_due, the reply needs no date decoding.
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// This signature has no date attribute on date_due. BeginInvoke still uses update_task's
        /// metadata, so the same date-only encoding is applied to the value.
        /// </summary>
        public System.IAsyncResult Beginupdate_task(string user_name, string id, string start_date, string name, string status, string priority, string description, System.DateTime date_due, string contact_name, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("update_task", new object[] {
                        user_name,
                        id,
                        start_date,
                        name,
                        status,
                        priority,
                        description,
                        date_due,
                        contact_name}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns update_task's string reply once the request finishes.
        /// </summary>
        public string Endupdate_task(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Takes a single name and returns task_detail[], a type registered through SoapInclude. It
        /// differs from taskdetail, which GetTasks returns.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/retrieve_task", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public task_detail[] retrieve_task(string name) {
            object[] results = this.Invoke("retrieve_task", new object[] {
                        name});
            // A nil array reply becomes null after the cast, which callers must allow for.
            return ((task_detail[])(results[0]));
        }
        
        /// <summary>
        /// One-argument asynchronous retrieve_task.
        /// </summary>
        public System.IAsyncResult Beginretrieve_task(string name, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("retrieve_task", new object[] {
                        name}, callback, asyncState);
        }
        
        /// <summary>
        /// Casts the retrieve_task reply to task_detail[].
        /// </summary>
        public task_detail[] Endretrieve_task(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((task_detail[])(results[0]));
        }
        
        /// <summary>
        /// user_name then id, the same shape as delete_contact and delete_calendar. Only the
        /// operation name tells the server which record type is meant.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/delete_task", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string delete_task(string user_name, string id) {
            object[] results = this.Invoke("delete_task", new object[] {
                        user_name,
                        id});
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Asynchronous delete_task with user_name and id.
        /// </summary>
        public System.IAsyncResult Begindelete_task(string user_name, string id, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("delete_task", new object[] {
                        user_name,
                        id}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the string reply of delete_task.
        /// </summary>
        public string Enddelete_task(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// date_sent carries the date data type, so it is written as a calendar date without a
        /// time. contact_ids is one string, and any list inside it must already be formatted by the
        /// caller, since this class neither builds nor checks it.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/track_email", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string track_email(string user_name, string contact_ids, [System.Xml.Serialization.SoapElementAttribute(DataType="date")] System.DateTime date_sent, string email_subject, string email_body) {
            // email_subject and email_body follow the date, and both go as whole strings with no
            // length limit applied here.
            object[] results = this.Invoke("track_email", new object[] {
                        user_name,
                        contact_ids,
                        date_sent,
                        email_subject,
                        email_body});
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// The date attribute is absent here. The request still uses track_email's metadata, so
        /// date_sent is written date-only exactly as in the blocking form.
        /// </summary>
        public System.IAsyncResult Begintrack_email(string user_name, string contact_ids, System.DateTime date_sent, string email_subject, string email_body, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("track_email", new object[] {
                        user_name,
                        contact_ids,
                        date_sent,
                        email_subject,
                        email_body}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the string reply of track_email, rethrowing any fault.
        /// </summary>
        public string Endtrack_email(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// binFile is a string, so any file content must already be in text form before the call.
        /// fileSize is a long and goes as an integer, unlike AddEmailAttachment, where filesize is
        /// a string.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/upload_emailattachment", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string upload_emailattachment(string email_id, string filename, string binFile, long fileSize) {
            // fileSize is boxed into the array and written as a 64-bit integer. It is not compared
            // with binFile's length here, so keeping the two consistent is up to the caller.
            object[] results = this.Invoke("upload_emailattachment", new object[] {
                        email_id,
                        filename,
                        binFile,
                        fileSize});
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Same four arguments as upload_emailattachment, started asynchronously.
        /// </summary>
        public System.IAsyncResult Beginupload_emailattachment(string email_id, string filename, string binFile, long fileSize, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("upload_emailattachment", new object[] {
                        email_id,
                        filename,
                        binFile,
                        fileSize}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the string reply of upload_emailattachment.
        /// </summary>
        public string Endupload_emailattachment(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Sends an array of contact_detail and gets back an array of the same type. Each element
        /// is serialized from its public members, with the type registered through SoapInclude on
        /// this class.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/create_contacts", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public contact_detail[] create_contacts(string user_name, contact_detail[] contacts) {
            // The contacts array is passed as one argument, not spread into the object array. A
            // null array is sent as a nil value.
            object[] results = this.Invoke("create_contacts", new object[] {
                        user_name,
                        contacts});
            // The returned array is a new, decoded array; it is not the one passed in. Its length
            // and order are whatever the server sent.
            return ((contact_detail[])(results[0]));
        }
        
        /// <summary>
        /// Asynchronous create_contacts. The contacts array is serialized when the request is
        /// written, so changing it before that point can alter what is sent.
        /// </summary>
        public System.IAsyncResult Begincreate_contacts(string user_name, contact_detail[] contacts, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("create_contacts", new object[] {
                        user_name,
                        contacts}, callback, asyncState);
        }
        
        /// <summary>
        /// Casts the create_contacts reply to contact_detail[].
        /// </summary>
        public contact_detail[] Endcreate_contacts(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((contact_detail[])(results[0]));
        }
        
        /// <summary>
        /// The task_detail counterpart of create_contacts: an array goes in and an array of the
        /// same type comes back.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/create_tasks", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public task_detail[] create_tasks(string user_name, task_detail[] tasks) {
            // user_name, then the whole tasks array as the second argument.
            object[] results = this.Invoke("create_tasks", new object[] {
                        user_name,
                        tasks});
            return ((task_detail[])(results[0]));
        }
        
        /// <summary>
        /// Asynchronous create_tasks with the task_detail array.
        /// </summary>
        public System.IAsyncResult Begincreate_tasks(string user_name, task_detail[] tasks, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("create_tasks", new object[] {
                        user_name,
                        tasks}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the task_detail[] decoded from the create_tasks reply.
        /// </summary>
        public task_detail[] Endcreate_tasks(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((task_detail[])(results[0]));
        }
        
        /// <summary>
        /// from_index and offset are ints, sent as encoded integers. For example, arguments ("u",
        /// 0, 25) produce the array {"u", 0, 25} with both numbers boxed. Any range rules are
        /// applied by the server, not checked here.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/contact_by_range", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public contact_detail[] contact_by_range(string user_name, int from_index, int offset) {
            // The two ints are boxed in this order. Swapping from_index and offset still
            // serializes cleanly but asks for a different range.
            object[] results = this.Invoke("contact_by_range", new object[] {
                        user_name,
                        from_index,
                        offset});
            return ((contact_detail[])(results[0]));
        }
        
        /// <summary>
        /// Asynchronous contact_by_range with the same string and two ints.
        /// </summary>
        public System.IAsyncResult Begincontact_by_range(string user_name, int from_index, int offset, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("contact_by_range", new object[] {
                        user_name,
                        from_index,
                        offset}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the contact_detail[] page for the contact_by_range request; a nil reply becomes
        /// null.
        /// </summary>
        public contact_detail[] Endcontact_by_range(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((contact_detail[])(results[0]));
        }
        
        /// <summary>
        /// Returns an int, the only value-type result alongside get_tasks_count and
        /// get_calendar_count. It takes a password, unlike contact_by_range.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/get_contacts_count", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public int get_contacts_count(string user_name, string password) {
            object[] results = this.Invoke("get_contacts_count", new object[] {
                        user_name,
                        password});
            // This is an unboxing cast. If results[0] were null, the cast would throw
            // NullReferenceException instead of returning 0.
            return ((int)(results[0]));
        }
        
        /// <summary>
        /// Asynchronous get_contacts_count with user_name and password.
        /// </summary>
        public System.IAsyncResult Beginget_contacts_count(string user_name, string password, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("get_contacts_count", new object[] {
                        user_name,
                        password}, callback, asyncState);
        }
        
        /// <summary>
        /// Unboxes the int reply of get_contacts_count.
        /// </summary>
        public int Endget_contacts_count(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            // The same unboxing applies as in the blocking form. The decoded value must be exactly
            // an int, or InvalidCastException is thrown.
            return ((int)(results[0]));
        }
        
        /// <summary>
        /// The task counterpart of contact_by_range: one string and two ints, returning
        /// task_detail[].
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/task_by_range", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public task_detail[] task_by_range(string user_name, int from_index, int offset) {
            // from_index precedes offset. Both are boxed ints, as in contact_by_range.
            object[] results = this.Invoke("task_by_range", new object[] {
                        user_name,
                        from_index,
                        offset});
            return ((task_detail[])(results[0]));
        }
        
        /// <summary>
        /// Asynchronous task_by_range.
        /// </summary>
        public System.IAsyncResult Begintask_by_range(string user_name, int from_index, int offset, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("task_by_range", new object[] {
                        user_name,
                        from_index,
                        offset}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the task_detail[] page from task_by_range.
        /// </summary>
        public task_detail[] Endtask_by_range(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((task_detail[])(results[0]));
        }
        
        /// <summary>
        /// Takes user_name and password and returns an int, like get_contacts_count under a
        /// different operation name.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/get_tasks_count", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public int get_tasks_count(string user_name, string password) {
            object[] results = this.Invoke("get_tasks_count", new object[] {
                        user_name,
                        password});
            // The unboxing cast means a missing value throws rather than reading as zero.
            return ((int)(results[0]));
        }
        
        /// <summary>
        /// Asynchronous get_tasks_count.
        /// </summary>
        public System.IAsyncResult Beginget_tasks_count(string user_name, string password, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("get_tasks_count", new object[] {
                        user_name,
                        password}, callback, asyncState);
        }
        
        /// <summary>
        /// Unboxes the int reply of get_tasks_count.
        /// </summary>
        public int Endget_tasks_count(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((int)(results[0]));
        }
        
        /// <summary>
        /// Returns tickets_list_array, the same type as get_tickets_list and create_ticket, even
        /// though the request is a credentials pair.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/get_tickets_columns", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public tickets_list_array get_tickets_columns(string user_name, string password) {
            object[] results = this.Invoke("get_tickets_columns", new object[] {
                        user_name,
                        password});
            // The tickets_list_array cast succeeds for any reply of that type, whichever of the
            // three operations produced it.
            return ((tickets_list_array)(results[0]));
        }
        
        /// <summary>
        /// Asynchronous get_tickets_columns with user_name and password.
        /// </summary>
        public System.IAsyncResult Beginget_tickets_columns(string user_name, string password, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("get_tickets_columns", new object[] {
                        user_name,
                        password}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the tickets_list_array from get_tickets_columns.
        /// </summary>
        public tickets_list_array Endget_tickets_columns(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((tickets_list_array)(results[0]));
        }
        
        /// <summary>
        /// Returns a single contact_column_detail object, not an array, decoded from the return
        /// part.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/get_contacts_columns", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public contact_column_detail get_contacts_columns(string user_name, string password) {
            object[] results = this.Invoke("get_contacts_columns", new object[] {
                        user_name,
                        password});
            // A nil reply becomes null here, so callers should check before reading its members.
            return ((contact_column_detail)(results[0]));
        }
        
        /// <summary>
        /// Asynchronous get_contacts_columns.
        /// </summary>
        public System.IAsyncResult Beginget_contacts_columns(string user_name, string password, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("get_contacts_columns", new object[] {
                        user_name,
                        password}, callback, asyncState);
        }
        
        /// <summary>
        /// Casts the get_contacts_columns reply to contact_column_detail.
        /// </summary>
        public contact_column_detail Endget_contacts_columns(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((contact_column_detail)(results[0]));
        }
        
        /// <summary>
        /// Same credential pair as get_contacts_columns, but the reply decodes to
        /// account_column_detail.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/get_accounts_columns", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public account_column_detail get_accounts_columns(string user_name, string password) {
            object[] results = this.Invoke("get_accounts_columns", new object[] {
                        user_name,
                        password});
            // The cast is to account_column_detail; a reply of another type throws
            // InvalidCastException.
            return ((account_column_detail)(results[0]));
        }
        
        /// <summary>
        /// Asynchronous get_accounts_columns.
        /// </summary>
        public System.IAsyncResult Beginget_accounts_columns(string user_name, string password, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("get_accounts_columns", new object[] {
                        user_name,
                        password}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the account_column_detail from get_accounts_columns.
        /// </summary>
        public account_column_detail Endget_accounts_columns(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((account_column_detail)(results[0]));
        }
        
        /// <summary>
        /// Returns a lead_column_detail for the same user_name and password pair.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/get_leads_columns", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public lead_column_detail get_leads_columns(string user_name, string password) {
            object[] results = this.Invoke("get_leads_columns", new object[] {
                        user_name,
                        password});
            // A nil reply makes this null.
            return ((lead_column_detail)(results[0]));
        }
        
        /// <summary>
        /// Asynchronous get_leads_columns.
        /// </summary>
        public System.IAsyncResult Beginget_leads_columns(string user_name, string password, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("get_leads_columns", new object[] {
                        user_name,
                        password}, callback, asyncState);
        }
        
        /// <summary>
        /// Casts the get_leads_columns reply to lead_column_detail.
        /// </summary>
        public lead_column_detail Endget_leads_columns(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((lead_column_detail)(results[0]));
        }
        
        /// <summary>
        /// The calendar member of the count trio, returning an int for user_name and password.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/get_calendar_count", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public int get_calendar_count(string user_name, string password) {
            object[] results = this.Invoke("get_calendar_count", new object[] {
                        user_name,
                        password});
            // Unboxing cast; a null here would throw NullReferenceException.
            return ((int)(results[0]));
        }
        
        /// <summary>
        /// Asynchronous get_calendar_count.
        /// </summary>
        public System.IAsyncResult Beginget_calendar_count(string user_name, string password, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("get_calendar_count", new object[] {
                        user_name,
                        password}, callback, asyncState);
        }
        
        /// <summary>
        /// Unboxes the int from get_calendar_count.
        /// </summary>
        public int Endget_calendar_count(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((int)(results[0]));
        }
        
        /// <summary>
        /// One string and two ints, returning calendar_detail[], in the same pattern as
        /// contact_by_range and task_by_range.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/calendar_by_range", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public calendar_detail[] calendar_by_range(string user_name, int from_index, int offset) {
            // from_index and offset go as boxed ints, in this order.
            object[] results = this.Invoke("calendar_by_range", new object[] {
                        user_name,
                        from_index,
                        offset});
            return ((calendar_detail[])(results[0]));
        }
        
        /// <summary>
        /// Asynchronous calendar_by_range.
        /// </summary>
        public System.IAsyncResult Begincalendar_by_range(string user_name, int from_index, int offset, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("calendar_by_range", new object[] {
                        user_name,
                        from_index,
                        offset}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the calendar_detail[] page, or null for a nil reply.
        /// </summary>
        public calendar_detail[] Endcalendar_by_range(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((calendar_detail[])(results[0]));
        }
        
        /// <summary>
        /// The array parameter is called tasks but holds calendar_detail items. tasks is also the
        /// name it is sent under, and calendar_detail[] is what comes back.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/create_calendars", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public calendar_detail[] create_calendars(string user_name, calendar_detail[] tasks) {
            // The calendar_detail array goes as the single second argument.
            object[] results = this.Invoke("create_calendars", new object[] {
                        user_name,
                        tasks});
            return ((calendar_detail[])(results[0]));
        }
        
        /// <summary>
        /// Asynchronous create_calendars. Its tasks parameter is a calendar_detail array, as in the
        /// blocking form.
        /// </summary>
        public System.IAsyncResult Begincreate_calendars(string user_name, calendar_detail[] tasks, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("create_calendars", new object[] {
                        user_name,
                        tasks}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the calendar_detail[] decoded from the create_calendars reply.
        /// </summary>
        public calendar_detail[] Endcreate_calendars(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((calendar_detail[])(results[0]));
        }
        
        /// <summary>
        /// Seven strings, with start_date and date_due as text. Unlike update_task, no date
        /// encoding is used here, and location comes last.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/create_calendar", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string create_calendar(string user_name, string start_date, string name, string description, string date_due, string contact_name, string location) {
            // date_due follows description, and contact_name and location close the list.
            object[] results = this.Invoke("create_calendar", new object[] {
                        user_name,
                        start_date,
                        name,
                        description,
                        date_due,
                        contact_name,
                        location});
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Asynchronous create_calendar in the same seven-string order.
        /// </summary>
        public System.IAsyncResult Begincreate_calendar(string user_name, string start_date, string name, string description, string date_due, string contact_name, string location, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("create_calendar", new object[] {
                        user_name,
                        start_date,
                        name,
                        description,
                        date_due,
                        contact_name,
                        location}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns create_calendar's string reply.
        /// </summary>
        public string Endcreate_calendar(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// The same fields as create_calendar with id inserted second. The order is otherwise
        /// identical, so adding the id shifts every later value by one position.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/update_calendar", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string update_calendar(string user_name, string id, string start_date, string name, string description, string date_due, string contact_name, string location) {
            // Eight strings; id sits between user_name and start_date.
            object[] results = this.Invoke("update_calendar", new object[] {
                        user_name,
                        id,
                        start_date,
                        name,
                        description,
                        date_due,
                        contact_name,
                        location});
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Asynchronous update_calendar with the eight strings in the same order.
        /// </summary>
        public System.IAsyncResult Beginupdate_calendar(string user_name, string id, string start_date, string name, string description, string date_due, string contact_name, string location, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("update_calendar", new object[] {
                        user_name,
                        id,
                        start_date,
                        name,
                        description,
                        date_due,
                        contact_name,
                        location}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns update_calendar's string reply.
        /// </summary>
        public string Endupdate_calendar(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Takes a name and returns calendar_detail[], as retrieve_task does for task_detail.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/retrieve_calendar", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public calendar_detail[] retrieve_calendar(string name) {
            object[] results = this.Invoke("retrieve_calendar", new object[] {
                        name});
            // Casts to calendar_detail[]; a nil reply becomes null.
            return ((calendar_detail[])(results[0]));
        }
        
        /// <summary>
        /// Asynchronous retrieve_calendar.
        /// </summary>
        public System.IAsyncResult Beginretrieve_calendar(string name, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("retrieve_calendar", new object[] {
                        name}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the calendar_detail[] from retrieve_calendar.
        /// </summary>
        public calendar_detail[] Endretrieve_calendar(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((calendar_detail[])(results[0]));
        }
        
        /// <summary>
        /// user_name then id, under the delete_calendar operation name.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/delete_calendar", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string delete_calendar(string user_name, string id) {
            object[] results = this.Invoke("delete_calendar", new object[] {
                        user_name,
                        id});
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Asynchronous delete_calendar.
        /// </summary>
        public System.IAsyncResult Begindelete_calendar(string user_name, string id, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("delete_calendar", new object[] {
                        user_name,
                        id}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns delete_calendar's string reply and surfaces any fault.
        /// </summary>
        public string Enddelete_calendar(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// id comes last here, after name and vendor_name. Most other update operations put id
        /// second, so positional copying from those signatures misplaces it.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/update_product", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string update_product(string user_name, string name, string vendor_name, string id) {
            // Four strings in the order user_name, name, vendor_name, id.
            object[] results = this.Invoke("update_product", new object[] {
                        user_name,
                        name,
                        vendor_name,
                        id});
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Asynchronous update_product, keeping id last.
        /// </summary>
        public System.IAsyncResult Beginupdate_product(string user_name, string name, string vendor_name, string id, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("update_product", new object[] {
                        user_name,
                        name,
                        vendor_name,
                        id}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns update_product's string reply.
        /// </summary>
        public string Endupdate_product(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Two strings, field then value, returning a string. Which field names are accepted is
        /// decided by the server; the client sends them as given.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/retrieve_product_id", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string retrieve_product_id(string field, string value) {
            // field precedes value; the two swapped would still serialize.
            object[] results = this.Invoke("retrieve_product_id", new object[] {
                        field,
                        value});
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Asynchronous retrieve_product_id.
        /// </summary>
        public System.IAsyncResult Beginretrieve_product_id(string field, string value, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("retrieve_product_id", new object[] {
                        field,
                        value}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns retrieve_product_id's string reply.
        /// </summary>
        public string Endretrieve_product_id(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Three strings, name then firstname then email, returned as a single string rather than a
        /// typed record.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/bravalin_retrieve_contact_id", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string bravalin_retrieve_contact_id(string name, string firstname, string email) {
            // name goes before firstname, which differs from the first_name, last_name order of
            // the contact methods.
            object[] results = this.Invoke("bravalin_retrieve_contact_id", new object[] {
                        name,
                        firstname,
                        email});
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Sends bravalin_retrieve_contact_id; the ocrm prefix exists only in this proxy's method
        /// names.
        /// </summary>
        public System.IAsyncResult Beginocrm_retrieve_contact_id(string name, string firstname, string email, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("bravalin_retrieve_contact_id", new object[] {
                        name,
                        firstname,
                        email}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the string reply of bravalin_retrieve_contact_id.
        /// </summary>
        public string Endocrm_retrieve_contact_id(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Returns contact details as one string, not as contact_detail or contactdetail. Any
        /// structure inside it must be parsed by the caller.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/bravalin_retrieve_contact_details", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string bravalin_retrieve_contact_details(string contactid) {
            object[] results = this.Invoke("bravalin_retrieve_contact_details", new object[] {
                        contactid});
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Asynchronous bravalin_retrieve_contact_details.
        /// </summary>
        public System.IAsyncResult Beginocrm_retrieve_contact_details(string contactid, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("bravalin_retrieve_contact_details", new object[] {
                        contactid}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns that string reply, unparsed.
        /// </summary>
        public string Endocrm_retrieve_contact_details(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Adds an app string after contactid. It is otherwise shaped like
        /// bravalin_retrieve_contact_details, but it uses a separate operation name.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/bravalin_retrieve_contact_details_with_external", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string bravalin_retrieve_contact_details_with_external(string contactid, string app) {
            // contactid then app, in this order.
            object[] results = this.Invoke("bravalin_retrieve_contact_details_with_external", new object[] {
                        contactid,
                        app});
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Asynchronous bravalin_retrieve_contact_details_with_external.
        /// </summary>
        public System.IAsyncResult Beginocrm_retrieve_contact_details_with_external(string contactid, string app, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("bravalin_retrieve_contact_details_with_external", new object[] {
                        contactid,
                        app}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns its string reply.
        /// </summary>
        public string Endocrm_retrieve_contact_details_with_external(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Takes a single companyid and returns one string.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/bravalin_retrieve_company_details", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string bravalin_retrieve_company_details(string companyid) {
            object[] results = this.Invoke("bravalin_retrieve_company_details", new object[] {
                        companyid});
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Asynchronous bravalin_retrieve_company_details.
        /// </summary>
        public System.IAsyncResult Beginocrm_retrieve_company_details(string companyid, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("bravalin_retrieve_company_details", new object[] {
                        companyid}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the company details string, unparsed.
        /// </summary>
        public string Endocrm_retrieve_company_details(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// One string in, one string out, under the operation name bravalin_retrieve_test.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/bravalin_retrieve_test", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string bravalin_retrieve_test(string test) {
            object[] results = this.Invoke("bravalin_retrieve_test", new object[] {
                        test});
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Asynchronous form of that operation.
        /// </summary>
        public System.IAsyncResult Beginocrm_retrieve_test(string test, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("bravalin_retrieve_test", new object[] {
                        test}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns its string reply.
        /// </summary>
        public string Endocrm_retrieve_test(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Three strings, with table and keyfield passed as text to the server. The reply is a
        /// string even though the name suggests a date, so no date decoding is done.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/bravalin_retrieve_modified_date_from_externalid", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string bravalin_retrieve_modified_date_from_externalid(string externalid, string table, string keyfield) {
            // externalid first, then table, then keyfield.
            object[] results = this.Invoke("bravalin_retrieve_modified_date_from_externalid", new object[] {
                        externalid,
                        table,
                        keyfield});
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Asynchronous bravalin_retrieve_modified_date_from_externalid.
        /// </summary>
        public System.IAsyncResult Beginocrm_retrieve_modified_date_from_externalid(string externalid, string table, string keyfield, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("bravalin_retrieve_modified_date_from_externalid", new object[] {
                        externalid,
                        table,
                        keyfield}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns its string reply, not a DateTime.
        /// </summary>
        public string Endocrm_retrieve_modified_date_from_externalid(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Takes only crmid and returns a string. Converting that string to a date is left to the
        /// caller.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/bravalin_retrieve_modified_date", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string bravalin_retrieve_modified_date(string crmid) {
            object[] results = this.Invoke("bravalin_retrieve_modified_date", new object[] {
                        crmid});
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Asynchronous bravalin_retrieve_modified_date.
        /// </summary>
        public System.IAsyncResult Beginocrm_retrieve_modified_date(string crmid, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("bravalin_retrieve_modified_date", new object[] {
                        crmid}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the string reply unchanged.
        /// </summary>
        public string Endocrm_retrieve_modified_date(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// externalid then app. The same pair, in the same order, is used by
        /// bravalin_retrieve_account_id_from_externalid.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/bravalin_retrieve_contact_id_by_externalid", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string bravalin_retrieve_contact_id_by_externalid(string externalid, string app) {
            // Both values go as strings in signature order.
            object[] results = this.Invoke("bravalin_retrieve_contact_id_by_externalid", new object[] {
                        externalid,
                        app});
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Sends bravalin_retrieve_contact_id_by_externalid asynchronously.
        /// </summary>
        public System.IAsyncResult Beginocrm_retrieve_contact_id_by_externalid(string externalid, string app, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("bravalin_retrieve_contact_id_by_externalid", new object[] {
                        externalid,
                        app}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns its string reply.
        /// </summary>
        public string Endocrm_retrieve_contact_id_by_externalid(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Same two arguments, in the same order, as bravalin_retrieve_contact_id_by_externalid; only
        /// the operation name differs.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/bravalin_retrieve_account_id_from_externalid", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string bravalin_retrieve_account_id_from_externalid(string externalid, string app) {
            // externalid and app are packed in the same positions used by the contact lookup
            // above.
            object[] results = this.Invoke("bravalin_retrieve_account_id_from_externalid", new object[] {
                        externalid,
                        app});
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Asynchronous form of bravalin_retrieve_account_id_from_externalid.
        /// </summary>
        public System.IAsyncResult Beginocrm_retrieve_account_id_from_externalid(string externalid, string app, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("bravalin_retrieve_account_id_from_externalid", new object[] {
                        externalid,
                        app}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns its string reply.
        /// </summary>
        public string Endocrm_retrieve_account_id_from_externalid(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Same two arguments as bravalin_retrieve_account_id_nocreate; only the operation name tells
        /// the server which of the two is meant.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/bravalin_retrieve_account_id", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string bravalin_retrieve_account_id(string accountname, string email) {
            // accountname then email. A call with them swapped still succeeds on the client and
            // sends each under the other's name.
            object[] results = this.Invoke("bravalin_retrieve_account_id", new object[] {
                        accountname,
                        email});
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Asynchronous bravalin_retrieve_account_id.
        /// </summary>
        public System.IAsyncResult Beginocrm_retrieve_account_id(string accountname, string email, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("bravalin_retrieve_account_id", new object[] {
                        accountname,
                        email}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns its string reply.
        /// </summary>
        public string Endocrm_retrieve_account_id(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Takes accountname and email in the same order as bravalin_retrieve_account_id.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/bravalin_retrieve_account_id_nocreate", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string bravalin_retrieve_account_id_nocreate(string accountname, string email) {
            // The operation name alone routes this request to the nocreate variant.
            object[] results = this.Invoke("bravalin_retrieve_account_id_nocreate", new object[] {
                        accountname,
                        email});
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Sends bravalin_retrieve_account_id_nocreate. Because its arguments match
        /// bravalin_retrieve_account_id, the operation string here is the only difference between
        /// the two requests.
        /// </summary>
        public System.IAsyncResult Beginocrm_retrieve_account_id_nocreate(string accountname, string email, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("bravalin_retrieve_account_id_nocreate", new object[] {
                        accountname,
                        email}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the string reply of the nocreate lookup.
        /// </summary>
        public string Endocrm_retrieve_account_id_nocreate(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// The same first three values as update_product, minus id: user_name, name, vendor_name.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/create_product", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string create_product(string user_name, string name, string vendor_name) {
            // Three strings in signature order.
            object[] results = this.Invoke("create_product", new object[] {
                        user_name,
                        name,
                        vendor_name});
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Asynchronous create_product.
        /// </summary>
        public System.IAsyncResult Begincreate_product(string user_name, string name, string vendor_name, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("create_product", new object[] {
                        user_name,
                        name,
                        vendor_name}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns create_product's string reply.
        /// </summary>
        public string Endcreate_product(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Takes only field; the returned string is not converted to a date here.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/retrieve_synchdate", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string retrieve_synchdate(string field) {
            object[] results = this.Invoke("retrieve_synchdate", new object[] {
                        field});
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Asynchronous retrieve_synchdate.
        /// </summary>
        public System.IAsyncResult Beginretrieve_synchdate(string field, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("retrieve_synchdate", new object[] {
                        field}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns its string reply.
        /// </summary>
        public string Endretrieve_synchdate(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Here field is the second argument, whereas retrieve_synchdate takes it alone. date is
        /// text and goes without date encoding, so its format is the caller's choice.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/set_synchdate", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string set_synchdate(string date, string field) {
            // date then field; reversing them would store the values under each other's names.
            object[] results = this.Invoke("set_synchdate", new object[] {
                        date,
                        field});
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Asynchronous set_synchdate with date before field.
        /// </summary>
        public System.IAsyncResult Beginset_synchdate(string date, string field, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("set_synchdate", new object[] {
                        date,
                        field}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns set_synchdate's string reply.
        /// </summary>
        public string Endset_synchdate(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// modifiedtime is a string and the reply is one string. Any list of ids inside it is not
        /// split by this class.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/bravalin_get_updated_contact_ids", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string bravalin_get_updated_contact_ids(string modifiedtime) {
            object[] results = this.Invoke("bravalin_get_updated_contact_ids", new object[] {
                        modifiedtime});
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Sends bravalin_get_updated_contact_ids asynchronously.
        /// </summary>
        public System.IAsyncResult Beginocrm_get_updated_contact_ids(string modifiedtime, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("bravalin_get_updated_contact_ids", new object[] {
                        modifiedtime}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns its reply string, unsplit.
        /// </summary>
        public string Endocrm_get_updated_contact_ids(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Adds app after modifiedtime, under a separate operation name.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/bravalin_get_updated_contact_ids_with_external", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string bravalin_get_updated_contact_ids_with_external(string modifiedtime, string app) {
            // modifiedtime then app.
            object[] results = this.Invoke("bravalin_get_updated_contact_ids_with_external", new object[] {
                        modifiedtime,
                        app});
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Asynchronous bravalin_get_updated_contact_ids_with_external.
        /// </summary>
        public System.IAsyncResult Beginocrm_get_updated_contact_ids_with_external(string modifiedtime, string app, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("bravalin_get_updated_contact_ids_with_external", new object[] {
                        modifiedtime,
                        app}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns its string reply.
        /// </summary>
        public string Endocrm_get_updated_contact_ids_with_external(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Four strings: crmid, externalid, tabid, app. tabid is the only field that separates this
        /// from the three-argument set_external_contact_id and set_external_company_id.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/bravalin_set_external_id", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string bravalin_set_external_id(string crmid, string externalid, string tabid, string app) {
            // tabid sits third, between externalid and app.
            object[] results = this.Invoke("bravalin_set_external_id", new object[] {
                        crmid,
                        externalid,
                        tabid,
                        app});
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Asynchronous bravalin_set_external_id in the same four-value order.
        /// </summary>
        public System.IAsyncResult Beginocrm_set_external_id(string crmid, string externalid, string tabid, string app, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("bravalin_set_external_id", new object[] {
                        crmid,
                        externalid,
                        tabid,
                        app}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns its string reply.
        /// </summary>
        public string Endocrm_set_external_id(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Has the same three names as bravalin_set_external_contact_id, crmid, externalid and app,
        /// but it reads rather than sets under its operation name.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/bravalin_retrieve_external_id", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string bravalin_retrieve_external_id(string crmid, string externalid, string app) {
            // Three strings in signature order.
            object[] results = this.Invoke("bravalin_retrieve_external_id", new object[] {
                        crmid,
                        externalid,
                        app});
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Asynchronous bravalin_retrieve_external_id.
        /// </summary>
        public System.IAsyncResult Beginocrm_retrieve_external_id(string crmid, string externalid, string app, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("bravalin_retrieve_external_id", new object[] {
                        crmid,
                        externalid,
                        app}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns its string reply.
        /// </summary>
        public string Endocrm_retrieve_external_id(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Three strings in the order crmid, externalid, app, with no tabid, unlike
        /// bravalin_set_external_id.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/bravalin_set_external_contact_id", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string bravalin_set_external_contact_id(string crmid, string externalid, string app) {
            // Three values packed as crmid, externalid, app.
            object[] results = this.Invoke("bravalin_set_external_contact_id", new object[] {
                        crmid,
                        externalid,
                        app});
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Asynchronous bravalin_set_external_contact_id.
        /// </summary>
        public System.IAsyncResult Beginocrm_set_external_contact_id(string crmid, string externalid, string app, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("bravalin_set_external_contact_id", new object[] {
                        crmid,
                        externalid,
                        app}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns its string reply.
        /// </summary>
        public string Endocrm_set_external_contact_id(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Same arguments and order as bravalin_set_external_contact_id; only the operation name
        /// differs.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/bravalin_set_external_company_id", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string bravalin_set_external_company_id(string crmid, string externalid, string app) {
            // The same three values as the contact variant; the operation string is what selects
            // the company form.
            object[] results = this.Invoke("bravalin_set_external_company_id", new object[] {
                        crmid,
                        externalid,
                        app});
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Asynchronous bravalin_set_external_company_id.
        /// </summary>
        public System.IAsyncResult Beginocrm_set_external_company_id(string crmid, string externalid, string app, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("bravalin_set_external_company_id", new object[] {
                        crmid,
                        externalid,
                        app}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns its string reply.
        /// </summary>
        public string Endocrm_set_external_company_id(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// contactid then companyid, under bravalin_make_contact_company_link. Which id is which is
        /// fixed by position.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/bravalin_make_contact_company_link", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string bravalin_make_contact_company_link(string contactid, string companyid) {
            // Two strings; reversing them would send each id under the other's name.
            object[] results = this.Invoke("bravalin_make_contact_company_link", new object[] {
                        contactid,
                        companyid});
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Asynchronous bravalin_make_contact_company_link.
        /// </summary>
        public System.IAsyncResult Beginocrm_make_contact_company_link(string contactid, string companyid, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("bravalin_make_contact_company_link", new object[] {
                        contactid,
                        companyid}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns its string reply.
        /// </summary>
        public string Endocrm_make_contact_company_link(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// username and password here, rather than the user_name spelling used elsewhere, because
        /// the parameter name goes on the wire. The reply is a string, and any XML inside it is not
        /// parsed by this class.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/bravalin_retrieve_invoicexml", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string bravalin_retrieve_invoicexml(string username, string password) {
            object[] results = this.Invoke("bravalin_retrieve_invoicexml", new object[] {
                        username,
                        password});
            // Returns the reply text as is; a nil reply becomes null.
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Asynchronous bravalin_retrieve_invoicexml.
        /// </summary>
        public System.IAsyncResult Beginocrm_retrieve_invoicexml(string username, string password, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("bravalin_retrieve_invoicexml", new object[] {
                        username,
                        password}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns its string reply, which may be large because it arrives in full before the cast.
        /// </summary>
        public string Endocrm_retrieve_invoicexml(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// accountname then postcode; compared with bravalin_retrieve_account_id, postcode takes
        /// email's place.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/bravalin_retrieve_account_id_postcode", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string bravalin_retrieve_account_id_postcode(string accountname, string postcode) {
            // Two strings in signature order.
            object[] results = this.Invoke("bravalin_retrieve_account_id_postcode", new object[] {
                        accountname,
                        postcode});
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Asynchronous bravalin_retrieve_account_id_postcode.
        /// </summary>
        public System.IAsyncResult Beginocrm_retrieve_account_id_postcode(string accountname, string postcode, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("bravalin_retrieve_account_id_postcode", new object[] {
                        accountname,
                        postcode}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns its string reply.
        /// </summary>
        public string Endocrm_retrieve_account_id_postcode(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// A single projectnum string goes in and a single string comes out.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/bravalin_retrieve_velbelio_opp_id", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string bravalin_retrieve_velbelio_opp_id(string projectnum) {
            object[] results = this.Invoke("bravalin_retrieve_velbelio_opp_id", new object[] {
                        projectnum});
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Asynchronous bravalin_retrieve_velbelio_opp_id.
        /// </summary>
        public System.IAsyncResult Beginocrm_retrieve_velbelio_opp_id(string projectnum, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("bravalin_retrieve_velbelio_opp_id", new object[] {
                        projectnum}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns its string reply.
        /// </summary>
        public string Endocrm_retrieve_velbelio_opp_id(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Three strings: contactid, opportunityid, relationship. relationship is free text from
        /// the client's side.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/bravalin_insertcontactopportunityrelationship", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string bravalin_insertcontactopportunityrelationship(string contactid, string opportunityid, string relationship) {
            // The ids come before relationship, in signature order.
            object[] results = this.Invoke("bravalin_insertcontactopportunityrelationship", new object[] {
                        contactid,
                        opportunityid,
                        relationship});
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Asynchronous bravalin_insertcontactopportunityrelationship.
        /// </summary>
        public System.IAsyncResult Beginocrm_insertcontactopportunityrelationship(string contactid, string opportunityid, string relationship, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("bravalin_insertcontactopportunityrelationship", new object[] {
                        contactid,
                        opportunityid,
                        relationship}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns its string reply.
        /// </summary>
        public string Endocrm_insertcontactopportunityrelationship(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Twenty-four strings whose names start with Opp. Values that look numeric, such as
        /// OppValue, OppFloorArea and OppUnits, and date-like ones such as OppStart and OppEnd, are
        /// all sent as text without conversion.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/bravalin_create_velbeliopotential", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string bravalin_create_velbeliopotential(string OppNumber, string OppName, string OppAddress1, string OppAddress2, string OppAddress3, string OppTown, string OppCounty, string OppPostcode, string OppValue, string OppStage, string OppPlans, string OppStart, string OppEnd, string OppPeriod, string OppStories, string OppFloorArea, string OppSiteArea, string OppUnits, string OppLatest, string OppDescription, string OppPlansText, string OppTender, string OppMaterials, string OppMore) {
            // The three address lines, town, county and postcode come before the value and stage
            // fields. OppMore closes the list.
            object[] results = this.Invoke("bravalin_create_velbeliopotential", new object[] {
                        OppNumber,
                        OppName,
                        OppAddress1,
                        OppAddress2,
                        OppAddress3,
                        OppTown,
                        OppCounty,
                        OppPostcode,
                        OppValue,
                        OppStage,
                        OppPlans,
                        OppStart,
                        OppEnd,
                        OppPeriod,
                        OppStories,
                        OppFloorArea,
                        OppSiteArea,
                        OppUnits,
                        OppLatest,
                        OppDescription,
                        OppPlansText,
                        OppTender,
                        OppMaterials,
                        OppMore});
            // Returns the single string part of the reply.
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// The 24 arguments must keep the order of bravalin_create_velbeliopotential.
        /// </summary>
        public System.IAsyncResult Beginocrm_create_velbeliopotential(string OppNumber, string OppName, string OppAddress1, string OppAddress2, string OppAddress3, string OppTown, string OppCounty, string OppPostcode, string OppValue, string OppStage, string OppPlans, string OppStart, string OppEnd, string OppPeriod, string OppStories, string OppFloorArea, string OppSiteArea, string OppUnits, string OppLatest, string OppDescription, string OppPlansText, string OppTender, string OppMaterials, string OppMore, System.AsyncCallback callback, object asyncState) {
            // Sends bravalin_create_velbeliopotential, whose metadata fixes the parameter names
            // each position is written under.
            return this.BeginInvoke("bravalin_create_velbeliopotential", new object[] {
                        OppNumber,
                        OppName,
                        OppAddress1,
                        OppAddress2,
                        OppAddress3,
                        OppTown,
                        OppCounty,
                        OppPostcode,
                        OppValue,
                        OppStage,
                        OppPlans,
                        OppStart,
                        OppEnd,
                        OppPeriod,
                        OppStories,
                        OppFloorArea,
                        OppSiteArea,
                        OppUnits,
                        OppLatest,
                        OppDescription,
                        OppPlansText,
                        OppTender,
                        OppMaterials,
                        OppMore}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the string reply of bravalin_create_velbeliopotential.
        /// </summary>
        public string Endocrm_create_velbeliopotential(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Takes userid and password, a different first parameter name from create_session and
        /// authenticate_user. The reply is one string.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/LoginToVtiger", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string LoginToVtiger(string userid, string password) {
            object[] results = this.Invoke("LoginToVtiger", new object[] {
                        userid,
                        password});
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Asynchronous LoginToVtiger with userid and password.
        /// </summary>
        public System.IAsyncResult BeginLoginToVtiger(string userid, string password, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("LoginToVtiger", new object[] {
                        userid,
                        password}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns its string reply.
        /// </summary>
        public string EndLoginToVtiger(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// username and emailaddress, written without underscores, go on the wire under those
        /// names. The result is contactdetail[], not the contact_detail[] that contact_by_email
        /// returns.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/SearchContactsByEmail", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public contactdetail[] SearchContactsByEmail(string username, string emailaddress) {
            object[] results = this.Invoke("SearchContactsByEmail", new object[] {
                        username,
                        emailaddress});
            // A nil reply becomes null after the array cast.
            return ((contactdetail[])(results[0]));
        }
        
        /// <summary>
        /// Asynchronous SearchContactsByEmail.
        /// </summary>
        public System.IAsyncResult BeginSearchContactsByEmail(string username, string emailaddress, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("SearchContactsByEmail", new object[] {
                        username,
                        emailaddress}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the contactdetail[] from SearchContactsByEmail.
        /// </summary>
        public contactdetail[] EndSearchContactsByEmail(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((contactdetail[])(results[0]));
        }
        
        /// <summary>
        /// Takes one contactid and returns projectdetail[], a type registered by SoapInclude.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/SearchContactsLinkedProjects", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public projectdetail[] SearchContactsLinkedProjects(string contactid) {
            object[] results = this.Invoke("SearchContactsLinkedProjects", new object[] {
                        contactid});
            // Casts to projectdetail[]; the other SearchContactsLinked operations use other
            // element types.
            return ((projectdetail[])(results[0]));
        }
        
        /// <summary>
        /// Asynchronous SearchContactsLinkedProjects.
        /// </summary>
        public System.IAsyncResult BeginSearchContactsLinkedProjects(string contactid, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("SearchContactsLinkedProjects", new object[] {
                        contactid}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the projectdetail[] reply.
        /// </summary>
        public projectdetail[] EndSearchContactsLinkedProjects(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((projectdetail[])(results[0]));
        }
        
        /// <summary>
        /// Takes a contactid. The reply is cast to contactdetail[], the same element type used by
        /// SearchContactsByEmail.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/SearchContactsLinkedHelpdesk", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public contactdetail[] SearchContactsLinkedHelpdesk(string contactid) {
            object[] results = this.Invoke("SearchContactsLinkedHelpdesk", new object[] {
                        contactid});
            // A reply that does not decode to contactdetail[] makes this cast throw
            // InvalidCastException.
            return ((contactdetail[])(results[0]));
        }
        
        /// <summary>
        /// Asynchronous SearchContactsLinkedHelpdesk.
        /// </summary>
        public System.IAsyncResult BeginSearchContactsLinkedHelpdesk(string contactid, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("SearchContactsLinkedHelpdesk", new object[] {
                        contactid}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the contactdetail[] reply.
        /// </summary>
        public contactdetail[] EndSearchContactsLinkedHelpdesk(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((contactdetail[])(results[0]));
        }
        
        /// <summary>
        /// One contactid in; the reply is also read as contactdetail[].
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/SearchContactsLinkedCompanies", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public contactdetail[] SearchContactsLinkedCompanies(string contactid) {
            object[] results = this.Invoke("SearchContactsLinkedCompanies", new object[] {
                        contactid});
            // A nil reply becomes null.
            return ((contactdetail[])(results[0]));
        }
        
        /// <summary>
        /// Asynchronous SearchContactsLinkedCompanies.
        /// </summary>
        public System.IAsyncResult BeginSearchContactsLinkedCompanies(string contactid, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("SearchContactsLinkedCompanies", new object[] {
                        contactid}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the contactdetail[] reply.
        /// </summary>
        public contactdetail[] EndSearchContactsLinkedCompanies(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((contactdetail[])(results[0]));
        }
        
        /// <summary>
        /// The same contactid-in, contactdetail[]-out shape, under the operation name
        /// SearchContactsLinkedOpportunities.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/SearchContactsLinkedOpportunities", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public contactdetail[] SearchContactsLinkedOpportunities(string contactid) {
            object[] results = this.Invoke("SearchContactsLinkedOpportunities", new object[] {
                        contactid});
            // Casts the decoded reply to contactdetail[].
            return ((contactdetail[])(results[0]));
        }
        
        /// <summary>
        /// Asynchronous SearchContactsLinkedOpportunities.
        /// </summary>
        public System.IAsyncResult BeginSearchContactsLinkedOpportunities(string contactid, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("SearchContactsLinkedOpportunities", new object[] {
                        contactid}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns its contactdetail[] reply.
        /// </summary>
        public contactdetail[] EndSearchContactsLinkedOpportunities(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((contactdetail[])(results[0]));
        }
        
        /// <summary>
        /// Returns quotedetail[] for a contactid.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/SearchContactsLinkedQuotes", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public quotedetail[] SearchContactsLinkedQuotes(string contactid) {
            object[] results = this.Invoke("SearchContactsLinkedQuotes", new object[] {
                        contactid});
            // Casts to quotedetail[]; a nil reply yields null.
            return ((quotedetail[])(results[0]));
        }
        
        /// <summary>
        /// Asynchronous SearchContactsLinkedQuotes.
        /// </summary>
        public System.IAsyncResult BeginSearchContactsLinkedQuotes(string contactid, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("SearchContactsLinkedQuotes", new object[] {
                        contactid}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the quotedetail[] reply.
        /// </summary>
        public quotedetail[] EndSearchContactsLinkedQuotes(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((quotedetail[])(results[0]));
        }
        
        /// <summary>
        /// Returns salesorderdetail[] for a contactid.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/SearchContactsLinkedSalesOrders", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public salesorderdetail[] SearchContactsLinkedSalesOrders(string contactid) {
            object[] results = this.Invoke("SearchContactsLinkedSalesOrders", new object[] {
                        contactid});
            // Casts to salesorderdetail[].
            return ((salesorderdetail[])(results[0]));
        }
        
        /// <summary>
        /// Asynchronous SearchContactsLinkedSalesOrders.
        /// </summary>
        public System.IAsyncResult BeginSearchContactsLinkedSalesOrders(string contactid, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("SearchContactsLinkedSalesOrders", new object[] {
                        contactid}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the salesorderdetail[] reply.
        /// </summary>
        public salesorderdetail[] EndSearchContactsLinkedSalesOrders(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((salesorderdetail[])(results[0]));
        }
        
        /// <summary>
        /// Returns purchaseorderdetail[] for a contactid.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/SearchContactsLinkedPurchaseOrders", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public purchaseorderdetail[] SearchContactsLinkedPurchaseOrders(string contactid) {
            object[] results = this.Invoke("SearchContactsLinkedPurchaseOrders", new object[] {
                        contactid});
            // Casts to purchaseorderdetail[]; null for a nil reply.
            return ((purchaseorderdetail[])(results[0]));
        }
        
        /// <summary>
        /// Asynchronous SearchContactsLinkedPurchaseOrders.
        /// </summary>
        public System.IAsyncResult BeginSearchContactsLinkedPurchaseOrders(string contactid, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("SearchContactsLinkedPurchaseOrders", new object[] {
                        contactid}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the purchaseorderdetail[] reply.
        /// </summary>
        public purchaseorderdetail[] EndSearchContactsLinkedPurchaseOrders(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((purchaseorderdetail[])(results[0]));
        }
        
        /// <summary>
        /// Returns invoicedetail[] for a contactid.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/SearchContactsLinkedInvoices", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public invoicedetail[] SearchContactsLinkedInvoices(string contactid) {
            object[] results = this.Invoke("SearchContactsLinkedInvoices", new object[] {
                        contactid});
            // Casts to invoicedetail[].
            return ((invoicedetail[])(results[0]));
        }
        
        /// <summary>
        /// Asynchronous SearchContactsLinkedInvoices.
        /// </summary>
        public System.IAsyncResult BeginSearchContactsLinkedInvoices(string contactid, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("SearchContactsLinkedInvoices", new object[] {
                        contactid}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the invoicedetail[] reply.
        /// </summary>
        public invoicedetail[] EndSearchContactsLinkedInvoices(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((invoicedetail[])(results[0]));
        }
        
        /// <summary>
        /// The third argument is an emailmsgdetail object. It is serialized as an encoded structure
        /// from its public members, so the whole message travels inside this one request.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/AddMessageToContact", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string AddMessageToContact(string username, string contactid, emailmsgdetail msgdtls) {
            // username, contactid, then the message object, in signature order.
            object[] results = this.Invoke("AddMessageToContact", new object[] {
                        username,
                        contactid,
                        msgdtls});
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Asynchronous AddMessageToContact. The emailmsgdetail object is read when the request is
        /// written, so it should not be changed before then.
        /// </summary>
        public System.IAsyncResult BeginAddMessageToContact(string username, string contactid, emailmsgdetail msgdtls, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("AddMessageToContact", new object[] {
                        username,
                        contactid,
                        msgdtls}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns AddMessageToContact's string reply.
        /// </summary>
        public string EndAddMessageToContact(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Six strings. filedata carries the content as text, filesize is a string here, not the
        /// long that upload_emailattachment uses, and username comes last.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/AddEmailAttachment", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string AddEmailAttachment(string emailid, string filedata, string filename, string filesize, string filetype, string username) {
            // emailid first and username last; the file fields sit between them.
            object[] results = this.Invoke("AddEmailAttachment", new object[] {
                        emailid,
                        filedata,
                        filename,
                        filesize,
                        filetype,
                        username});
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Asynchronous AddEmailAttachment in the same six-value order.
        /// </summary>
        public System.IAsyncResult BeginAddEmailAttachment(string emailid, string filedata, string filename, string filesize, string filetype, string username, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("AddEmailAttachment", new object[] {
                        emailid,
                        filedata,
                        filename,
                        filesize,
                        filetype,
                        username}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns AddEmailAttachment's string reply.
        /// </summary>
        public string EndAddEmailAttachment(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Sixteen strings. friendlyname is added after filename, and nine id fields, gsContactId
        /// through gsPurchaseOrderId, come between filetype and username. Empty or null ids are
        /// sent as given.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/AddEmailAttachmentNew", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string AddEmailAttachmentNew(string emailid, string filedata, string filename, string friendlyname, string filesize, string filetype, string gsContactId, string gsProjectId, string gsHelpdeskId, string gsCompanyId, string gsOpportunityId, string gsSalesOrderId, string gsInvoiceId, string gsQuoteId, string gsPurchaseOrderId, string username) {
            // The nine gs ids follow a fixed order, running contact, project, helpdesk, company,
            // opportunity, sales order, invoice, quote, purchase order. A caller that skips one
            // shifts all later ids.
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
        
        /// <summary>
        /// Asynchronous AddEmailAttachmentNew. The array must keep the sixteen values in the
        /// blocking form's order.
        /// </summary>
        public System.IAsyncResult BeginAddEmailAttachmentNew(string emailid, string filedata, string filename, string friendlyname, string filesize, string filetype, string gsContactId, string gsProjectId, string gsHelpdeskId, string gsCompanyId, string gsOpportunityId, string gsSalesOrderId, string gsInvoiceId, string gsQuoteId, string gsPurchaseOrderId, string username, System.AsyncCallback callback, object asyncState) {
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
        /// Returns AddEmailAttachmentNew's string reply.
        /// </summary>
        public string EndAddEmailAttachmentNew(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// username and a modifiedtime string in; contactdetail[] out. modifiedtime is text, so its
        /// format is set by the caller.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/GetContacts", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public contactdetail[] GetContacts(string username, string modifiedtime) {
            object[] results = this.Invoke("GetContacts", new object[] {
                        username,
                        modifiedtime});
            // A nil reply yields null from this cast.
            return ((contactdetail[])(results[0]));
        }
        
        /// <summary>
        /// Asynchronous GetContacts.
        /// </summary>
        public System.IAsyncResult BeginGetContacts(string username, string modifiedtime, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetContacts", new object[] {
                        username,
                        modifiedtime}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the contactdetail[] from GetContacts.
        /// </summary>
        public contactdetail[] EndGetContacts(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((contactdetail[])(results[0]));
        }
        
        /// <summary>
        /// Sends a contactdetail[] and receives only a string, unlike create_contacts, which
        /// returns an array.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/AddContacts", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string AddContacts(string username, contactdetail[] cntdtls) {
            // The cntdtls array travels as a single argument after username.
            object[] results = this.Invoke("AddContacts", new object[] {
                        username,
                        cntdtls});
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Asynchronous AddContacts with the contactdetail array.
        /// </summary>
        public System.IAsyncResult BeginAddContacts(string username, contactdetail[] cntdtls, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("AddContacts", new object[] {
                        username,
                        cntdtls}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns AddContacts' string reply.
        /// </summary>
        public string EndAddContacts(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// The same shape as AddContacts; only the operation name differs.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/UpdateContacts", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string UpdateContacts(string username, contactdetail[] cntdtls) {
            // username then the contactdetail array.
            object[] results = this.Invoke("UpdateContacts", new object[] {
                        username,
                        cntdtls});
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Asynchronous UpdateContacts.
        /// </summary>
        public System.IAsyncResult BeginUpdateContacts(string username, contactdetail[] cntdtls, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("UpdateContacts", new object[] {
                        username,
                        cntdtls}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns UpdateContacts' string reply.
        /// </summary>
        public string EndUpdateContacts(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Takes a single crmid string, not an array, even though the name is plural. The string is
        /// sent as given.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/DeleteContacts", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string DeleteContacts(string username, string crmid) {
            // username then crmid.
            object[] results = this.Invoke("DeleteContacts", new object[] {
                        username,
                        crmid});
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Asynchronous DeleteContacts.
        /// </summary>
        public System.IAsyncResult BeginDeleteContacts(string username, string crmid, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("DeleteContacts", new object[] {
                        username,
                        crmid}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns DeleteContacts' string reply.
        /// </summary>
        public string EndDeleteContacts(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Takes only username and returns taskdetail[], distinct from task_detail[].
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/GetTasks", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public taskdetail[] GetTasks(string username) {
            object[] results = this.Invoke("GetTasks", new object[] {
                        username});
            // A nil reply becomes null after the cast.
            return ((taskdetail[])(results[0]));
        }
        
        /// <summary>
        /// Asynchronous GetTasks.
        /// </summary>
        public System.IAsyncResult BeginGetTasks(string username, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetTasks", new object[] {
                        username}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the taskdetail[] reply.
        /// </summary>
        public taskdetail[] EndGetTasks(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((taskdetail[])(results[0]));
        }
        
        /// <summary>
        /// Sends a taskdetail[] array and receives a string.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/AddTasks", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string AddTasks(string username, taskdetail[] taskdtls) {
            // username then the taskdtls array.
            object[] results = this.Invoke("AddTasks", new object[] {
                        username,
                        taskdtls});
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Asynchronous AddTasks.
        /// </summary>
        public System.IAsyncResult BeginAddTasks(string username, taskdetail[] taskdtls, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("AddTasks", new object[] {
                        username,
                        taskdtls}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns AddTasks' string reply.
        /// </summary>
        public string EndAddTasks(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// The same request shape as AddTasks, under the UpdateTasks operation name.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/UpdateTasks", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string UpdateTasks(string username, taskdetail[] taskdtls) {
            // username then the taskdetail array.
            object[] results = this.Invoke("UpdateTasks", new object[] {
                        username,
                        taskdtls});
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Asynchronous UpdateTasks.
        /// </summary>
        public System.IAsyncResult BeginUpdateTasks(string username, taskdetail[] taskdtls, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("UpdateTasks", new object[] {
                        username,
                        taskdtls}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns UpdateTasks' string reply.
        /// </summary>
        public string EndUpdateTasks(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// username and a single crmid string, matching DeleteContacts.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/DeleteTasks", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string DeleteTasks(string username, string crmid) {
            // Two strings in signature order.
            object[] results = this.Invoke("DeleteTasks", new object[] {
                        username,
                        crmid});
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Asynchronous DeleteTasks.
        /// </summary>
        public System.IAsyncResult BeginDeleteTasks(string username, string crmid, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("DeleteTasks", new object[] {
                        username,
                        crmid}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns DeleteTasks' string reply.
        /// </summary>
        public string EndDeleteTasks(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Takes username and returns clndrdetail[], distinct from calendar_detail[].
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/GetClndr", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public clndrdetail[] GetClndr(string username) {
            object[] results = this.Invoke("GetClndr", new object[] {
                        username});
            // Casts to clndrdetail[]; null for a nil reply.
            return ((clndrdetail[])(results[0]));
        }
        
        /// <summary>
        /// Asynchronous GetClndr.
        /// </summary>
        public System.IAsyncResult BeginGetClndr(string username, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetClndr", new object[] {
                        username}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns the clndrdetail[] reply.
        /// </summary>
        public clndrdetail[] EndGetClndr(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((clndrdetail[])(results[0]));
        }
        
        /// <summary>
        /// Sends a clndrdetail[] array and receives a string.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/AddClndr", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string AddClndr(string username, clndrdetail[] clndrdtls) {
            // username then the clndrdtls array.
            object[] results = this.Invoke("AddClndr", new object[] {
                        username,
                        clndrdtls});
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Asynchronous AddClndr.
        /// </summary>
        public System.IAsyncResult BeginAddClndr(string username, clndrdetail[] clndrdtls, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("AddClndr", new object[] {
                        username,
                        clndrdtls}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns AddClndr's string reply.
        /// </summary>
        public string EndAddClndr(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// The same shape as AddClndr, under the UpdateClndr operation name.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/UpdateClndr", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string UpdateClndr(string username, clndrdetail[] clndrdtls) {
            // username then the clndrdetail array.
            object[] results = this.Invoke("UpdateClndr", new object[] {
                        username,
                        clndrdtls});
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Asynchronous UpdateClndr.
        /// </summary>
        public System.IAsyncResult BeginUpdateClndr(string username, clndrdetail[] clndrdtls, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("UpdateClndr", new object[] {
                        username,
                        clndrdtls}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns UpdateClndr's string reply.
        /// </summary>
        public string EndUpdateClndr(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// username and one crmid string, as in DeleteContacts and DeleteTasks.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/DeleteClndr", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string DeleteClndr(string username, string crmid) {
            // Two strings in signature order.
            object[] results = this.Invoke("DeleteClndr", new object[] {
                        username,
                        crmid});
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Asynchronous DeleteClndr.
        /// </summary>
        public System.IAsyncResult BeginDeleteClndr(string username, string crmid, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("DeleteClndr", new object[] {
                        username,
                        crmid}, callback, asyncState);
        }
        
        /// <summary>
        /// Returns DeleteClndr's string reply.
        /// </summary>
        public string EndDeleteClndr(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Three strings: username, emailid, entityid. Unlike AddMessageToContact, no message
        /// object is sent, only ids.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("http://localhost/cynobex_pm/contactserialize.php/AddMessageToEntity", RequestNamespace="http://www.cynobex.co.uk", ResponseNamespace="http://www.cynobex.co.uk")]
        [return: System.Xml.Serialization.SoapElementAttribute("return")]
        public string AddMessageToEntity(string username, string emailid, string entityid) {
            // emailid comes before entityid; swapping them would send each id under the other's
            // name.
            object[] results = this.Invoke("AddMessageToEntity", new object[] {
                        username,
                        emailid,
                        entityid});
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Asynchronous AddMessageToEntity in the same three-value order.
        /// </summary>
        public System.IAsyncResult BeginAddMessageToEntity(string username, string emailid, string entityid, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("AddMessageToEntity", new object[] {
                        username,
                        emailid,
                        entityid}, callback, asyncState);
        }
        
        /// <summary>
        /// Waits for the AddMessageToEntity request started above and rethrows any fault it raised.
        /// </summary>
        public string EndAddMessageToEntity(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            // Returns the single string part of the AddMessageToEntity reply, or null when the
            // reply is nil.
            return ((string)(results[0]));
        }
    }
}
