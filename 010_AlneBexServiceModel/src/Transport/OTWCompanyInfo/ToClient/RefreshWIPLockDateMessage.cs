using System;

namespace AlneBex.ServiceModel.Transport.OTWCompanyInfo.ToClient
{
    /// <summary>
    /// This is to handle the single setting updates for OTWCompanyInfo
    /// </summary>
    [Serializable]
    [MessageLabel("RefreshWIPLockDate")]
    public class RefreshWIPLockDateMessage
    {
    }
}
