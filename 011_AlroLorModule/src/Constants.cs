/*
 * Shared settings for syncing with Exchange: enum codes for sync direction, folder kind, image
 * source and connection state; OAuth sign-in values; a temp folder; a subscription timeout; a SQL
 * count of matching names; and the extended property that links an Exchange item to a local
 * contact. All members are static, so every caller sees the same values.
 */
using Microsoft.Exchange.WebServices.Data;
using System;
using System.IO;

namespace AlroLor.Module
{
    public static partial class OMXUtility
    {
        public enum SyncMode
        {
            OneWay,
            TwoWay,
        }

        public enum ContactImageSoruce
        {
            /// <summary>
            /// NO_SOURCE is 0, so an unset field reads as no source; the others follow as 1, 2 and
            /// 3.
            /// </summary>
            NO_SOURCE = 0,
            FACEBOOK,
            TWITTER,
            LINKEDIN
        };

        public enum FolderType
        {
            Contacts,
            Calendar,
            Mail,
            Tasks
        }

        public enum OMXAuthenticationStatus
        {
            /// <summary>
            /// Members without an alias number from 0 in order, so NotLicensed is 0 and
            /// FolderRetrievalFailure is 12.
            /// </summary>
            NotLicensed,
            NoOTXConnection,
            NoStatus,
            NoCredentials,
            AuthenticationSuccessful,
            AutoDiscoverFailure,
            IncorrectCredentials,
            OAuthTokenExpired,
            AppPasswordNeeded,
            ExchangeURLTestFailed,
            CredentialAssemblyFailed,
            NoExchangeConnection,
            FolderRetrievalFailure,

            // The names the connection test and the transport handler use for the same states.
            Success = AuthenticationSuccessful,
            ExchangeAuthenticationSuccess = AuthenticationSuccessful,
            Failed_At_AutoDiscovery = AutoDiscoverFailure,
            Wrong_Exchange_Credentials = IncorrectCredentials,
            ExchangeAuthenticationFailure = IncorrectCredentials,
            Failed_Refresh_Of_OAuth = OAuthTokenExpired,
            Failed = ExchangeURLTestFailed
        }

        /// <summary>
        /// The common endpoint accepts accounts from any Azure AD tenant.
        /// </summary>
        public static readonly String authority = "https://login.microsoftonline.com/common";
        public static readonly String clientID = "YOUR_CLIENT_ID";
        public static readonly String resource = "https://outlook.office365.com";

        /// <summary>
        /// Combining the parts gives "&lt;AppData&gt;\PelriNor Professional\Exchange Sync
        /// Temp\". The trailing backslash lets callers append file names directly.
        /// </summary>
        public static readonly string tempPath = String.Format("{0}\\Exchange Sync Temp\\", Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "PelriNor Professional"));
        /// <summary>
        /// 1440 minutes is 24 hours.
        /// </summary>
        public static readonly int pullSubscriptionTimeout = 1440; // Timeout in minutes

        /* Used for matching names, matches any of the 3 portions of a name field */
        public const string nameCheckQuery = @"
                    select
                    (
	                    select
		                    count( * )
	                    from tblContacts
	                    where
                            isnull( fldCompanyName, '' ) = {0} and
                            isnull( fldFirstName, '' ) = {1} and
                            isnull( fldLastName, '' ) = {2}
                    )
                    +
                    (
	                    select
		                    count( * )
	                    from tblAltContacts a
	                    inner join tblContacts c on c.fldContactID = a.fldContactID
	                    where
                            isnull( c.fldCompanyName, '' ) = {0} and
                            isnull( a.fldFirstName, '' ) = {1} and
                            isnull( a.fldLastName, '' ) = {2}
                    )
                    +
                    (
	                    select
		                    count( * )
	                    from tblFamilyInfo f
	                    inner join tblContacts c on c.fldContactID = f.fldContactID
	                    where
                            isnull( c.fldCompanyName, '' ) = {0} and
                            isnull( f.fldFirstName, '' ) = {1} and
                            isnull( f.fldLastName, '' ) = {2}
                    )
                ";

        private static readonly Guid otLinkPropertryID = new Guid("{5EE0816E-3E70-4832-BA2D-440D7039A81D}");
        /// <summary>
        /// Exchange matches this property by GUID, name and String type together, so changing any
        /// of them leaves existing links unreadable.
        /// </summary>
        public static readonly ExtendedPropertyDefinition extendedPropertyOTLinkID = new ExtendedPropertyDefinition(otLinkPropertryID, "OT Link ID", MapiPropertyType.String);
        /// <summary>
        /// Loads with this set return only the item ID and the link ID.
        /// </summary>
        public static readonly PropertySet contactPropertySet = new PropertySet(BasePropertySet.IdOnly, extendedPropertyOTLinkID);

        public static Uri clientAppUri = new Uri("https://OMX");

        /// <summary>
        /// Not readonly, so any code can reassign this shared value.
        /// </summary>
        public static DateTime nullDate = new DateTime(1970, 1, 1);
    }
}
