using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// The ribbons (host ribbon IDs) a ribbon component is built for. One bit per ribbon, in the
    /// order OBDELIXRibbonsConvertor names them. The msr* names are the property values; the
    /// Mail_Read ... Word_Document names are the same bits under the ribbon IDs' own spelling, and
    /// msrOutlook/msrExcel/msrWord/msrAccess/msrPowerPoint group the ribbons of one host.
    /// </summary>
    [Flags, ComVisible(false)]
    public enum OBDELIXRibbons : long
    {
        msrNone = 0,
        msrOutlookMailRead = 1,
        msrOutlookMailCompose = 2,
        msrOutlookMeetingRequestRead = 4,
        msrOutlookMeetingRequestSend = 8,
        msrOutlookAppointment = 16,
        msrOutlookContact = 32,
        msrOutlookJournal = 64,
        msrOutlookTask = 128,
        msrOutlookDistributionList = 256,
        msrOutlookReport = 512,
        msrOutlookResend = 1024,
        msrOutlookResponseRead = 2048,
        msrOutlookResponseCompose = 4096,
        msrOutlookResponseCounterPropose = 8192,
        msrOutlookRSS = 16384,
        msrOutlookPostRead = 32768,
        msrOutlookPostCompose = 65536,
        msrOutlookSharingRead = 131072,
        msrOutlookSharingCompose = 262144,
        msrExcelWorkbook = 524288,
        msrWordDocument = 1048576,
        msrAccessDatabase = 2097152,
        msrPowerPointPresentation = 4194304,

        msrOutlook = 524287,
        msrExcel = msrExcelWorkbook,
        msrWord = msrWordDocument,
        msrAccess = msrAccessDatabase,
        msrPowerPoint = msrPowerPointPresentation,

        Mail_Read = msrOutlookMailRead,
        Mail_Compose = msrOutlookMailCompose,
        MeetingRequest_Read = msrOutlookMeetingRequestRead,
        MeetingRequest_Send = msrOutlookMeetingRequestSend,
        Appointment = msrOutlookAppointment,
        Contact = msrOutlookContact,
        Journal = msrOutlookJournal,
        Task = msrOutlookTask,
        DistributionList = msrOutlookDistributionList,
        Report = msrOutlookReport,
        Resend = msrOutlookResend,
        Response_Read = msrOutlookResponseRead,
        Response_Compose = msrOutlookResponseCompose,
        Response_CounterPropose = msrOutlookResponseCounterPropose,
        RSS = msrOutlookRSS,
        Post_Read = msrOutlookPostRead,
        Post_Compose = msrOutlookPostCompose,
        Sharing_Read = msrOutlookSharingRead,
        Sharing_Compose = msrOutlookSharingCompose,
        Excel_Workbook = msrExcelWorkbook,
        Word_Document = msrWordDocument,
        Access_Database = msrAccessDatabase,
        PowerPoint_Presentation = msrPowerPointPresentation
    }
}
