/*
 * Labels for the two WIP lock date messages; values omit the constants' Message suffix.
 */
namespace AlneBex.ServiceModel.Transport.OTWCompanyInfo
{
    public class OTWCompanyInfoTransportMessageLabels
    {
        public const string WIPLockDateChangedMessage = "WIPLockDateChanged";
        public const string RefreshWIPLockDateMessage = "RefreshWIPLockDate";
    }
}
