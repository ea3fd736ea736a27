using System.IO;
using AlneBex.DAL.Optimizations;

namespace QueueHandler.Module
{

    /// <summary>
    /// Utility Module - Contains misc. methods and getters.
    /// </summary>
    public static class Utility
    {

        #region Public Methods

        /// <summary>
        /// Returns a temporary directory for the current user which is PelriNor
        /// + Drop Folders Temp Folder. Creates the directory if it does not exist.
        /// </summary>
        /// <returns>A DirectoryInfo object of the temporary download directory.</returns>
        public static DirectoryInfo GetTemporaryDirectory()
        {
            // The path is per user because it sits under the user's temp folder, for example
            // %TEMP%\PelriNor\Drop Folder Temp.
            string downloadPath =
                Path.Combine(Path.GetTempPath(), "PelriNor", "Drop Folder Temp");

            // The returned DirectoryInfo reflects the state before creation, so its Exists can
            // still read false after the directory has been created.
            var info = new DirectoryInfo(downloadPath);

            if (!info.Exists)
                LinqLayer.Utility.CreateDirectory(downloadPath);

            return info;
        }

        #endregion
    }
}
