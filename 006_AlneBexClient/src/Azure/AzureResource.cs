using AlneBex.ServiceModel.Azure;
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;

namespace AlneBex.Client.Azure
{
    public class AzureResource
    {
        public string ResourceName { get; set; }

        public ResourceType Type { get; set; }

        /// <summary>How many other listeners the relay resource has; each gets a kill request.</summary>
        public int ListenerCount { get; set; }

        public SasToken Token { get; set; }
    }

    /// <summary>
    /// A shared access signature ("SharedAccessSignature sr=..&amp;sig=..&amp;se=..&amp;skn=..").
    /// </summary>
    public class SasToken
    {
        public string TokenString { get; set; }

        /// <summary>The token's expiry, from its se field (seconds since 1970, UTC).</summary>
        public DateTime ExpiresOn
        {
            get
            {
                var expiry = (TokenString ?? string.Empty).Split(' ', '&')
                    .Select(part => part.Split('='))
                    .FirstOrDefault(pair => pair.Length == 2 && pair[0] == "se");
                return expiry == null
                    ? DateTime.MinValue
                    : new DateTime(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc).AddSeconds(long.Parse(expiry[1], CultureInfo.InvariantCulture));
            }
        }
    }

    /// <summary>What the sign-in service answers for a signed-in company.</summary>
    public class ResourceGrant
    {
        public string RelayNamespace { get; set; }

        public string ServiceBusNamespace { get; set; }

        public List<AzureResource> Resources { get; set; } = new List<AzureResource>();
    }
}
