/*
 * Replaces a Windows service's files from a staging directory given on the command line as source
 * directory, target directory and service name. Main waits for the service to stop and backs the
 * target up to a folder under the temp path named after the service. It then empties the target
 * and copies the source over it. If that throws, the backup is copied back with restoring set, so
 * single failures do not stop the rollback. The staging and backup folders are then deleted and
 * the service started, with progress and errors sent to the event log through WriteToLog.
 */
using System;
using System.IO;
using System.ServiceProcess;
using System.Diagnostics;

namespace mibeTec
{
    class Program
    {
        private static string copyFrom;
        private static string copyTo;
        /// <summary>
        /// Besides naming the service, this is the event log source WriteToLog writes under.
        /// </summary>
        private static string serviceName;

        static void Main(string[] args)
        {
            // With fewer than three arguments the program ends without logging or touching the
            // service.
            if (args.Length < 3) return;

            copyFrom = args[0];
            copyTo = args[1];
            serviceName = args[2];

            // An InvalidOperationException from the wait is swallowed, so the update goes on even
            // when the service's status cannot be read.
            try
            {
                using (ServiceController service = new ServiceController(serviceName))
                {
                    // No timeout is given and this program never calls Stop, so this blocks until
                    // something else stops the service.
                    service.WaitForStatus(ServiceControllerStatus.Stopped);
                }
            }
            catch (InvalidOperationException)
            {
            }

            WriteToLog(string.Format("Updating {0}...", serviceName));

            // With no staging directory nothing is copied, but the service is still started below.
            if (Directory.Exists(copyFrom))
            {
                var tempPath = Path.Combine(Path.GetTempPath(), serviceName);

                try
                {
                    Copy(copyTo, tempPath);
                    // The target is emptied first so that files absent from the new version do not
                    // survive the update.
                    RecursiveDelete(new DirectoryInfo(copyTo));
                    Copy(copyFrom, copyTo);
                    WriteToLog("Finished copying " + copyFrom + " to " + copyTo);
                }
                catch (System.Exception ex)
                {
                    WriteToLog("Could not finish update: " + ex.ToString());
                    // Restores the backup over whatever partial copy is left; a file that fails is
                    // logged and skipped, so the rest is still restored and the service restarted.
                    CopyAll(new DirectoryInfo(tempPath), new DirectoryInfo(copyTo), true);
                }
                finally
                {
                    // This runs on success and failure alike, so the staging directory is consumed
                    // even when the update was rolled back.
                    RecursiveDelete(new DirectoryInfo(copyFrom));
                    RecursiveDelete(new DirectoryInfo(tempPath));
                }
            }

             // Start is tried whether the update succeeded, was rolled back or was skipped.
             try
            {
                using (ServiceController service = new ServiceController(serviceName))
                {
                    service.Start();
                    service.WaitForStatus(ServiceControllerStatus.Running);
                }
            }
            catch (System.Exception ex)
            {
                WriteToLog("Could not start service: " + ex.ToString());
            }

        }

        public static void Copy(string sourceDirectory, string targetDirectory)
        {
            WriteToLog(string.Format("Copying directory: {0} \r\nto\r\n {1}",sourceDirectory, targetDirectory));

            DirectoryInfo diSource = new DirectoryInfo(sourceDirectory);
            DirectoryInfo diTarget = new DirectoryInfo(targetDirectory);

            CopyAll(diSource, diTarget);
        }

        /// <summary>
        /// Mirrors source into target, recursing into subdirectories. With restoring false, the
        /// first failing file aborts the whole copy by rethrowing through every level. With
        /// restoring true, errors are logged and the walk goes on.
        /// </summary>
        public static void CopyAll(DirectoryInfo source, DirectoryInfo target, bool restoring = false)
        {
            try
            {
                if (!Directory.Exists(target.FullName))
                {
                    Directory.CreateDirectory(target.FullName);
                }

                // Copy each file into the new directory.
                foreach (FileInfo fi in source.GetFiles())
                {
                    try
                    {
                        // Overwrites existing files; a file that fails is logged and the error is
                        // passed on to the caller, except while restoring a backup.
                        fi.CopyTo(Path.Combine(target.FullName, fi.Name), true);
                    }
                    catch (System.Exception ex)
                    {
                        WriteToLog(ex.ToString());
                        if (!restoring) throw;
                    }

                }

                // Copy each subdirectory using recursion.
                foreach (DirectoryInfo diSourceSubDir in source.GetDirectories())
                {
                    // CreateSubdirectory returns an existing folder as is, so copying over a
                    // non-empty target merges into it.
                    DirectoryInfo nextTargetSubDir =
                        target.CreateSubdirectory(diSourceSubDir.Name);
                    CopyAll(diSourceSubDir, nextTargetSubDir, restoring);
                }
            }
            catch (System.Exception ex)
            {
                // This also catches failures in listing the source or creating target directories,
                // not just file copies.
                WriteToLog(ex.ToString());
                if (!restoring) throw;
            }
        }

        /// <summary>
        /// Children are deleted first because Delete without recursion needs an empty directory. A
        /// file or folder that cannot be deleted is logged and skipped, and its parents then stay
        /// too. A missing directory is ignored.
        /// </summary>
        public static void RecursiveDelete(DirectoryInfo baseDir)
        {
            if (!baseDir.Exists) return;
            foreach (var dir in baseDir.EnumerateDirectories())
            {
                RecursiveDelete(dir);
            }
            var files = baseDir.EnumerateFiles();
            foreach (var file in files)
            {
                try
                {
                    file.Delete();
                }
                catch (System.Exception ex)
                {
                    WriteToLog("Could not delete " + file.Name + Environment.NewLine + ex.ToString());
                }
            }
            try
            {
                baseDir.Delete();
            }
            catch (System.Exception ex)
            {
                WriteToLog("Could not delete " + baseDir + Environment.NewLine + ex.ToString());
            }
        }

        private static void WriteToLog(string s)
        {
            try
            {
                // Any failure to write the entry is swallowed, so logging never interrupts the
                // update.
                EventLog.WriteEntry(serviceName, s, EventLogEntryType.Information);
            }
            catch { };
        }

    }
}
