/*
 * Plain data class whose public string fields carry one task's details, mapped for XML
 * serialization as the SOAP type task_detail in the given namespace.
 */
using System.Xml.Serialization;
using System.Web.Services.Protocols;
using System.Web.Services;
[System.Xml.Serialization.SoapTypeAttribute("task_detail", "http://localhost/soap/ocrmsoap")]
public class task_detail {
    
    public string start_date;
    
    public string date_modified;
    
    public string name;
    
    public string status;
    
    public string date_due;
    
    public string time_due;
    
    public string priority;
    
    public string description;
    
    public string contact_name;
    
    public string id;
}
