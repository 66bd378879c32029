using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles OBDELIXPublisherAppEvents.MailMergeGenerateBarcode; the handler returns the barcode in e.BarCode.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXPublisherGenerateBarcode_EventHandler(object sender, OBDELIXPublisherGenerateBarcodeEventArgs e);
}
