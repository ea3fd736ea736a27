/*
 * Request identifying one custom report by CustomReportID, with no other settings.
 */
using System;

namespace AlneBex.ServiceModel.Transport.Report_Automation.ToService
{
    [Serializable]
    [MessageLabel("GenerateReportNowMessage")]
    public class GenerateReportNowMessage
    {
        public int CustomReportID { get; set; }
    }
}
