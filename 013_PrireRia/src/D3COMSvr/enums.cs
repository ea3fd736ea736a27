/*
 * Declares two enums, each tagged with a fixed Guid, for debug level and upload target.
 */
namespace D3COMSvr
{
    using System;
    using System.Runtime.InteropServices;

    [Guid("D23F8E30-2EB4-47C9-B1B8-D4C02EE51BD1")]
    public enum DFEnums_DebugLevel
    {
        NONE, LOW, MEDIUM, HIGH
    }

    [Guid("24BEA107-110F-402C-B320-F6887DF507D5")]
    public enum DFEnums_PostToServer
    {
        /// <summary>
        /// SANDBOX follows PRODUCTION, so its value is 2, and NO_UPLOAD is 0.
        /// </summary>
        PRODUCTION = 1, SANDBOX, NO_UPLOAD = 0
    }
}
