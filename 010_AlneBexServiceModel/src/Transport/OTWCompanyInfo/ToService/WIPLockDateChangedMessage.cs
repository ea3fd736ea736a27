using System;

namespace AlneBex.ServiceModel.Transport.OTWCompanyInfo.ToService
{
    /// <summary>
    /// This is to handle the single setting updates for OTWCompanyInfo
    /// </summary>
    [Serializable]
    [MessageLabel("WIPLockDateChanged")]
    public class WIPLockDateChangedMessage
    {
    }
}
