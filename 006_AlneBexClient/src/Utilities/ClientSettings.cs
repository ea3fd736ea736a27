using Microsoft.Win32;
using System;

namespace AlneBex.Client.Utilities
{
    /// <summary>
    /// The client's settings, kept beside the company settings under Software\Dormetro\SecAttr
    /// (current user first, then local machine).
    /// </summary>
    public static class ClientSettings
    {
        private const string SettingsKey = @"Software\Dormetro\SecAttr";
        // Mono's file-backed registry loses values when threads open the same key at once.
        private static readonly object registryLock = new object();

        /// <summary>The cloud sign-in service's address (value SignInEndpoint).</summary>
        public static Uri SignInEndpoint
        {
            get
            {
                var value = Read("SignInEndpoint");
                if (string.IsNullOrEmpty(value))
                {
                    throw new InvalidOperationException($@"The sign-in service's address is not set (value SignInEndpoint under HKCU\{SettingsKey}).");
                }
                return new Uri(value.EndsWith("/") ? value : value + "/");
            }
        }

        private static string Read(string name)
        {
            lock (registryLock)
            {
                using (var user = Registry.CurrentUser.OpenSubKey(SettingsKey))
                using (var machine = Registry.LocalMachine.OpenSubKey(SettingsKey))
                {
                    return (user?.GetValue(name) ?? machine?.GetValue(name)) as string;
                }
            }
        }
    }
}
