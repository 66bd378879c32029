/*
 * Declares the plain record types that the web service sends and receives as SOAP-encoded XML,
 * with one class per kind of CRM record, such as contacts, calendar entries, tasks, leads,
 * accounts, tickets and knowledge-base entries. Each class is only public fields with no methods,
 * so the XML serializer builds each element from a field name and its value. Every class is tagged
 * with the same SOAP namespace, so they all share one schema namespace on the wire.
 */
using System.Web;
using System.Web.Services;
using System.Xml.Serialization;
using MySql.Data.MySqlClient;
using RalteRel.ELinkProvider;

/// <summary>
/// SoapType puts this encoded type in the given namespace, and each field name becomes an element
/// name. Renaming a field therefore changes the message format that clients must match.
/// </summary>
[SoapType(Namespace="http://localhost/soap/ocrmsoap")]
public class contact_detail
{
	public string email_address;
	public string first_name;
	public string last_name;
	public string primary_address_city;
	public string account_name;
	public string account_id;
	public string id;
	public string salutation;
	public string title;
	public string phone_mobile;
	public string reports_to;
	public string primary_address_street;
	public string primary_address_state;
	public string primary_address_postalcode;
	public string primary_address_country;
	public string alt_address_city;
	public string alt_address_street;
	public string alt_address_state;
	public string alt_address_postalcode;
	public string alt_address_country;
	public string office_phone;
	public string home_phone;
	public string other_phone;
	public string fax;
	public string department;
	/// <summary>
	/// Dates travel as plain strings. Nothing in this type checks or fixes their format, so any
	/// parsing happens wherever the value is filled or read.
	/// </summary>
	public string birthdate;
	public string assistant_name;
	public string assistant_phone;
}

/// <summary>
/// A calendar entry in the compact shape, with start and due dates as separate strings and no
/// separate time fields, unlike calendar_detail further down.
/// </summary>
[SoapType(Namespace="http://localhost/soap/ocrmsoap")]
public class clndrdetail
{
	public string id;
	public string subject;
	public string startdate;
	public string duedate;
	public string location;
	public string description;
	public string contactname;
	public string category;
}
/// <summary>
/// Has the same fields as clndrdetail, except that status and priority replace location.
/// </summary>
[SoapType(Namespace="http://localhost/soap/ocrmsoap")]
public class taskdetail
{
	public string id;
	public string subject;
	public string startdate;
	public string duedate;
	public string status;
	public string priority;
	public string description;
	public string contactname;
	public string category;
}
/// <summary>
/// Holds only the subject, body and sent date, with no id or recipient field, so a message cannot
/// be looked up again from this record alone.
/// </summary>
[SoapType(Namespace="http://localhost/soap/ocrmsoap")]
public class emailmsgdetail
{
	public string subject;
	public string body;
	public string datesent;

}
/// <summary>
/// The invoice, purchase order, sales order and quote types are separate classes even where their
/// fields match. Changing one leaves the others' wire format untouched.
/// </summary>
[SoapType(Namespace="http://localhost/soap/ocrmsoap")]
public class invoicedetail
{
	public string subject;
	public string date;
	public string status;
	public string id;
}
[SoapType(Namespace="http://localhost/soap/ocrmsoap")]
public class purchaseorderdetail
{
	public string subject;
	public string date;
	public string status;
	public string id;
}
[SoapType(Namespace="http://localhost/soap/ocrmsoap")]
public class salesorderdetail
{
	public string subject;
	public string amount;
	public string id;
}
[SoapType(Namespace="http://localhost/soap/ocrmsoap")]
public class quotedetail
{
	public string subject;
	public string stage;
	public string amount;
	public string id;
}
[SoapType(Namespace="http://localhost/soap/ocrmsoap")]
public class projectdetail
{
	public string id;
	public string name;
	public string projecttype;
}
/// <summary>
/// A second contact shape, separate from contact_detail, whose field names have no underscores and
/// which adds middlename, description, category and externalid. Clients see the two as different
/// types.
/// </summary>
[SoapType(Namespace="http://localhost/soap/ocrmsoap")]
public class contactdetail
{
	public string id;
	public string title;
	public string firstname;
	public string middlename;
	public string lastname;
	public string birthdate;
	public string emailaddress;
	public string jobtitle;
	public string department;
	public string accountname;
	public string officephone;
	public string homephone;
	public string otherphone;
	public string fax;
	public string mobile;
	public string asstname;
	public string asstphone;
	public string reportsto;
	public string mailingstreet;
	public string mailingcity;
	public string mailingstate;
	public string mailingzip;
	public string mailingcountry;
	public string otherstreet;
	public string othercity;
	public string otherstate;
	public string otherzip;
	public string othercountry;
	public string description;
	public string category;
	public string externalid;
}

/// <summary>
/// Splits the due value into date_due and time_due, while start_date has no separate time field.
/// </summary>
[SoapType(Namespace="http://localhost/soap/ocrmsoap")]
public class calendar_detail
{
	public string start_date;
	public string date_modified;
	public string name;
	public string location;
	public string date_due;
	public string time_due;
	public string description;
	public string contact_name;
	public string id;
}

/// <summary>
/// Flags such as deleted and converted are strings, not booleans, so their allowed values are set
/// by whatever fills them.
/// </summary>
[SoapType(Namespace="http://localhost/soap/ocrmsoap")]
public class lead_column_detail
{
	public string id;
	public string date_entered;
	public string date_modified;
	public string modified_user_id;
	public string assigned_user_id;
	public string salutation;
	public string first_name;
	public string last_name;
	public string company;
	public string designation;
	public string lead_source;
	public string industry;
	public string annual_revenue;
	public string license_key;
	public string phone;
	public string mobile;
	public string fax;
	public string email;
	public string yahoo_id;
	public string website;
	public string lead_status;
	public string rating;
	public string employees;
	public string address_street;
	public string address_city;
	public string address_state;
	public string address_postalcode;
	public string address_country;
	public string description;
	public string deleted;
	public string converted;
}

/// <summary>
/// Has two email fields, email1 and email2, and parentid is carried as a plain string with no
/// nested account object.
/// </summary>
[SoapType(Namespace="http://localhost/soap/ocrmsoap")]
public class account_column_detail
{
	public string accountid;
	public string accountname;
	public string parentid;
	public string account_type;
	public string industry;
	public string annualrevenue;
	public string rating;
	public string ownership;
	public string siccode;
	public string tickersymbol;
	public string phone;
	public string otherphone;
	public string email1;
	public string email2;
	public string website;
	public string fax;
}

/// <summary>
/// Its fields match the first nineteen fields of contact_detail by name, but it is a separate type,
/// so a field added to one does not appear in the other.
/// </summary>
[SoapType(Namespace="http://localhost/soap/ocrmsoap")]
public class contact_column_detail
{
	public string email_address;
	public string first_name;
	public string last_name;
	public string primary_address_city;
	public string account_name;
	public string id;
	public string salutation;
	public string title;
	public string phone_mobile;
	public string reports_to;
	public string primary_address_street;
	public string primary_address_state;
	public string primary_address_postalcode;
	public string primary_address_country;
	public string alt_address_city;
	public string alt_address_street;
	public string alt_address_state;
	public string alt_address_postalcode;
	public string alt_address_country;
}

/// <summary>
/// Despite the name, this holds one comment record; a list of comments is an array of these.
/// </summary>
[SoapType(Namespace="http://localhost/soap/ocrmsoap")]
public class ticket_update_comment_array
{
	public string ticketid;
	public string parent_id;
	public string createdtime;
	public string comments;
}

/// <summary>
/// The comments and createdtime arrays are separate fields. Nothing in the type makes them the same
/// length or pairs entry i of one with entry i of the other, so any such pairing is up to the code
/// that fills them.
/// </summary>
[SoapType(Namespace="http://localhost/soap/ocrmsoap")]
public class KBase_faq
{
	public string id;
	public string product_id;
	public string question;
	public string answer;
	public string category;
	public string faqcreatedtime;
	public string faqmodifiedtime;
	public string[] comments;
	public string[] createdtime;
}

[SoapType(Namespace="http://localhost/soap/ocrmsoap")]
public class KBase_product
{
	public string productid;
	public string productname;
}

/// <summary>
/// Nests the other knowledge-base types, so one message can carry the category names, the products
/// and the FAQ entries together.
/// </summary>
[SoapType(Namespace="http://localhost/soap/ocrmsoap")]
public class KBase_array
{	
	public string[] faqcategory;
	public KBase_product[] product;
	public KBase_faq[] faq;
}

/// <summary>
/// Each field holds one string, not an array, even where the name is plural, so how several values
/// are packed into one string is decided outside this type.
/// </summary>
[SoapType(Namespace="http://localhost/soap/ocrmsoap")]
public class combo_values_array
{
	public string productid;
	public string productname;	
	public string ticketpriorities;
	public string ticketseverities;
	public string ticketcategories;	
}

[SoapType(Namespace="http://localhost/soap/ocrmsoap")]
public class ticket_comments_array
{
	public string comments;
}

/// <summary>
/// Product, priority, severity, status and category are carried as text inside each ticket row, not
/// as references to other records.
/// </summary>
[SoapType(Namespace="http://localhost/soap/ocrmsoap")]
public class tickets_list_array
{
	public string ticketid;
	public string title;	
	public string groupname;
	public string firstname;
	public string lastname;
	public string parent_id;
	public string productid;
	public string productname;
	public string priority;
	public string severity;
	public string status;
	public string category;
	public string description;	
	public string solution;
	public string createdtime;
	public string modifiedtime;
}

/// <summary>
/// The support start and end dates are strings, so any comparison against the current date needs
/// parsing wherever they are read.
/// </summary>
[SoapType(Namespace="http://localhost/soap/ocrmsoap")]
public class user_array
{
	public string id;
	public string user_name;
	public string user_password;
	public string last_login;
	public string support_start_date;
	public string support_end_date;
}
