/*
 * Request switching automation on or off for the custom report given by CustomReportID.
 */
using System;

namespace AlneBex.ServiceModel.Transport.Report_Automation.ToService
{
    [Serializable]
    [MessageLabel("ToggleReportAutomationMessage")]
    public class ToggleReportAutomationMessage
    {
        public bool CustomReportAutomationEnabled { get; set; }
        public int CustomReportID { get; set; }
    }
}
