namespace GarsaVik.bravalin {
    using System.Diagnostics;
    using System.Xml.Serialization;
    using System;
    using System.Web.Services.Protocols;
    using System.ComponentModel;
    using System.Xml.Schema;
    
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.SoapTypeAttribute("contactdetail", "http://localhost/soap/vtigerolservice")]
    public partial class contactdetail {
        /// <remarks/>
        public string id;

        /// <remarks/>
        public string title;

        /// <remarks/>
        public string firstname;
        
        /// <remarks/>
        public string middlename;
        
        /// <remarks/>
        public string lastname;
        
        /// <remarks/>
        public string birthdate;
        
        /// <remarks/>
        public string emailaddress;
        
        /// <remarks/>
        public string jobtitle;
        
        /// <remarks/>
        public string department;
        
        /// <remarks/>
        public string accountname;
        
        /// <remarks/>
        public string officephone;
        
        /// <remarks/>
        public string homephone;
        
        /// <remarks/>
        public string otherphone;
        
        /// <remarks/>
        public string fax;
        
        /// <remarks/>
        public string mobile;
        
        /// <remarks/>
        public string asstname;
        
        /// <remarks/>
        public string asstphone;
        
        /// <remarks/>
        public string reportsto;
        
        /// <remarks/>
        public string mailingstreet;
        
        /// <remarks/>
        public string mailingcity;
        
        /// <remarks/>
        public string mailingstate;
        
        /// <remarks/>
        public string mailingzip;
        
        /// <remarks/>
        public string mailingcountry;
        
        /// <remarks/>
        public string otherstreet;
        
        /// <remarks/>
        public string othercity;
        
        /// <remarks/>
        public string otherstate;
        
        /// <remarks/>
        public string otherzip;
        
        /// <remarks/>
        public string othercountry;
        
        /// <remarks/>
        public string description;
        
        /// <remarks/>
        public string category;
        
        /// <remarks/>
        public string externalid;
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.SoapTypeAttribute("clndrdetail", "http://localhost/soap/vtigerolservice")]
    public partial class clndrdetail {
        /// <remarks/>
        public string id;
        
        /// <remarks/>
        public string subject;
        
        /// <remarks/>
        public string startdate;
        
        /// <remarks/>
        public string duedate;
        
        /// <remarks/>
        public string location;
        
        /// <remarks/>
        public string description;
        
        /// <remarks/>
        public string contactname;
        
        /// <remarks/>
        public string category;
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.SoapTypeAttribute("taskdetail", "http://localhost/soap/vtigerolservice")]
    public partial class taskdetail {
        /// <remarks/>
        public string id;
        
        /// <remarks/>
        public string subject;
        
        /// <remarks/>
        public string startdate;
        
        /// <remarks/>
        public string duedate;
        
        /// <remarks/>
        public string status;
        
        /// <remarks/>
        public string priority;
        
        /// <remarks/>
        public string description;
        
        /// <remarks/>
        public string contactname;
        
        /// <remarks/>
        public string category;
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.SoapTypeAttribute("emailmsgdetail", "http://localhost/soap/vtigerolservice")]
    public partial class emailmsgdetail {
        
        /// <remarks/>
        public string subject;
        
        /// <remarks/>
        public string body;
        
        /// <remarks/>
        public string datesent;
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.SoapTypeAttribute("invoicedetail", "http://localhost/soap/vtigerolservice")]
    public partial class invoicedetail {
        /// <remarks/>
        public string subject;
        
        /// <remarks/>
        public string date;
        
        /// <remarks/>
        public string status;
        
        /// <remarks/>
        public string id;
    }    

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.SoapTypeAttribute("purchaseorderdetail", "http://localhost/soap/vtigerolservice")]
    public partial class purchaseorderdetail {
        /// <remarks/>
        public string subject;
        
        /// <remarks/>
        public string date;
        
        /// <remarks/>
        public string status;
        
        /// <remarks/>
        public string id;
    }        
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.SoapTypeAttribute("salesorderdetail", "http://localhost/soap/vtigerolservice")]
    public partial class salesorderdetail {
        
        /// <remarks/>
        public string subject;
        
        /// <remarks/>
        public string amount;

        /// <remarks/>
        public string id;
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.SoapTypeAttribute("quotedetail", "http://localhost/soap/vtigerolservice")]
    public partial class quotedetail {
        /// <remarks/>
        public string subject;
        
        /// <remarks/>
        public string stage;
        
        /// <remarks/>
        public string amount;
        
        /// <remarks/>
        public string id;
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.SoapTypeAttribute("projectdetail", "http://localhost/soap/vtigerolservice")]
    public partial class projectdetail {
        
        /// <remarks/>
        public string id;
        
        /// <remarks/>
        public string name;
        
        /// <remarks/>
        public string projecttype;
    }
}
