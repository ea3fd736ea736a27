/*
 * Polls a remote portal for new documents, saves each one into its contact's document folder and
 * records it through the document manager. It then tells the Flex transport client which records
 * were created. Start builds one job from the injected factory. That job's condition gates each
 * run on a ten-minute delay, an auto-download setting and portal authentication. After each run
 * the result handler either drops the canceled job or sets the next run time and re-enqueues the
 * same job. Within a run, JobTask matches documents to contacts by tax entity ID and hands up to
 * five at a time to DownloadPortal2Doc, where the single document manager is shared under a lock.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using Common.Logging;
using AlneBex.Client.Transport;
using AlneBex.ServiceModel.Transport;
using AlneBex.ServiceModel.Transport.Portal2Transport.ToClient;
using LinqLayer;
using PortalServiceModel.Classes;
using AlneBex.DMS;
using AlneBex.DAL.Repositories;
using AlneBex.Jobs;
using PortalServiceModel.ViewModels;

namespace Portal2.Module.Jobs
{
    public class DocumentDownloadJob
    {
        // Job vars
        private readonly Stopwatch _runtimeTimer;
        /// <summary>
        /// Earliest time JobCondition lets a run begin; it starts at Portal2Utility.nullDate and is
        /// moved to ten minutes after each finished, uncanceled run.
        /// </summary>
        private DateTime _nextJobRunTime;
        /// <summary>
        /// Set true when JobTask begins and false both at its end and in the result handler, so a
        /// run that throws partway still clears it.
        /// </summary>
        public bool IsJobCurrentlyRunning { get; set; }
        private readonly ILog _logger = null;
        private readonly Func<IJob> _jobFactory = null;
        private readonly IDocManager _docManager = null;
        private readonly Func<IContactRepository> _contactFactory = null;
        private readonly ITransportListener _transportListener = null;

        /// <summary>
        /// The one job instance; Start sets it and the result handler of a canceled run clears it
        /// to null, so Stop relies on Start having been called first.
        /// </summary>
        private IJob _documentDownloadJob = null;
        public bool HasJobStarted { get; set; }
        string _syncJobName = string.Empty;

        public DocumentDownloadJob(
            ILoggerFactoryAdapter loggerFactory,
            Func<IJob> jobFactory,
            IDocManager docManager,
            Func<IContactRepository> contactFactory,
            ITransportListener transportListener)
        {
            _logger = loggerFactory.GetLogger(GetType());
            _jobFactory = jobFactory;
            _docManager = docManager;
            _contactFactory = contactFactory;
            _transportListener = transportListener;

            _runtimeTimer = new Stopwatch();
            _nextJobRunTime = Portal2Utility.nullDate;
            IsJobCurrentlyRunning = false;
            HasJobStarted = false;

            _syncJobName = "DocumentDownloadJob";
        }

        public void Start()
        {
            _logger.Trace(string.Format("[Portal 2] [{0}] Creating portal 2 document download job.", _syncJobName));

            // All handlers are attached to this same instance; the trailing Enqueue queues it only
            // once, and the OnAnyResult handler is what queues it again after each run.
            _documentDownloadJob = _jobFactory();
            _documentDownloadJob
                .SetName(_syncJobName)
                .ExecuteOnCondition(() => JobCondition())
                .SetWork(() => JobTask())
                .OnFaulted(task =>
                {
                    _logger.Debug(string.Format("[Portal 2] [{0}] Portal 2 document download job faulted unexpectedly.", _syncJobName), task.Exception);
                })
                .OnAnyResult(task =>
                {
                    IsJobCurrentlyRunning = false;
                    // A canceled job is dropped and HasJobStarted reset, so a later Start builds a
                    // fresh job through the factory.
                    if (_documentDownloadJob.Canceled)
                    {
                        _logger.Trace(string.Format("[Portal 2] [{0}] Canceling portal 2 document download job.", _syncJobName));
                        HasJobStarted = false;
                        _documentDownloadJob = null;
                    }
                    else //Re-Enqueue the idle document download job.
                    {
                        // Measured from when the run ended, so runs are ten minutes apart however
                        // long each one took.
                        _nextJobRunTime = DateTime.Now.AddMinutes(10);
                        _logger.Trace(string.Format("[Portal 2] [{0}] Next job run time is at {1} local time.", _syncJobName, _nextJobRunTime.ToString()));

                        _logger.Trace(string.Format("[Portal 2] [{0}] Enqueuing portal 2 document download job.", _syncJobName));
                        _documentDownloadJob.Enqueue();
                    }
                })
                .OnCompleted(task =>
                {
                    _logger.Trace(string.Format("[Portal 2] [{0}] Portal 2 document download job completed.", _syncJobName));
                })
                .OnCanceled(task =>
                {
                    _logger.Trace(string.Format("[Portal 2] [{0}] Canceling portal 2 document download job.", _syncJobName));
                })
                .Enqueue();

            HasJobStarted = true;
        }

        public void Stop()
        {
            _logger.Trace(string.Format("[Portal 2] [{0}] Cancel Requested.", _syncJobName));
            // Cancel only requests cancellation; the cleanup happens in the OnAnyResult handler
            // once the job reports its result.
            _documentDownloadJob.Cancel();
        }

        public void JobTask()
        {
            _logger.Trace(string.Format("[Portal 2] [{0}] Starting portal 2 document download job.", _syncJobName));
            IsJobCurrentlyRunning = true;
            _runtimeTimer.Reset();
            _runtimeTimer.Start();

            List<DocumentDTO> newDocumentsFromPortal2 = Manager.Instance.GetNewDocuments();
            // The parallel loop below may still take items out of this order.
            IOrderedEnumerable<DocumentDTO> orderedFluxDocuments = newDocumentsFromPortal2.OrderBy(x => x.TaxEntity_ID);
            
            // Contacts are loaded once per run and searched in memory for each document; only
            // contacts with a nonzero TaxEntityID are loaded, so a document whose TaxEntity_ID is
            // 0 never finds a match.
            List<Contact> portal2Contacts = GetPortal2Contacts();
            List<int> documentIDs = new List<int>();

            Parallel.ForEach(orderedFluxDocuments, new ParallelOptions() { MaxDegreeOfParallelism = 5 }, documentToDownload =>
            {
                // When several contacts share the tax entity ID, the first one in the list
                // receives the document.
                var contact = portal2Contacts.FirstOrDefault(x => x.TaxEntityID == documentToDownload.TaxEntity_ID);

                if (contact != null)
                {
                    string dmsAccess = string.Empty;
                    // Checked per document against that contact's company; a failed check logs the
                    // reason returned through dmsAccess and skips only this document while the
                    // loop goes on.
                    if (DMSCheck.CheckDMSAccess(contact.CompanyID, _logger, ref dmsAccess))
                    {
                        int docID = DownloadPortal2Doc(documentToDownload, contact.ContactID);
                        // DownloadPortal2Doc returns 0 for every failure, so only a nonzero ID
                        // means a record was created.
                        if (docID != 0)
                        {
                            // List<int>.Add must not run on several threads at once, so additions
                            // from the parallel workers are serialized on the list itself.
                            lock (documentIDs)
                            {
                                documentIDs.Add(docID);
                            }
                            _logger.Trace(string.Format("[{0}] Created new document with portal 2 ID = {1}", _syncJobName, documentToDownload.ID));
                        }
                    }
                    else
                    {
                        _logger.Error("[Portal 2] [" + _syncJobName + "] DMS cannot be accessed. Portal 2 document download job will not run: " + dmsAccess);
                    }
                }
                else
                {
                    _logger.Debug(string.Format("Document with tax entity ID = {0} cannot be downloaded because no matching contact can be found.", documentToDownload.TaxEntity_ID));
                }
            });

            // One message carries all IDs from this run and is sent only after the parallel loop
            // has finished; Task.Run hands the enqueue to the thread pool, so JobTask does not
            // wait for it.
            if (documentIDs.Any())
            {
                Task.Run(() =>
                {
                    _transportListener.EnqueueMessage(new TransportMessage<RefreshOTDocumentsMessagePortal2>
                    {
                        To = TransportClientType.Flex,
                        RespondBackTo = Guid.Empty,
                        Message = new RefreshOTDocumentsMessagePortal2 { DocumentIDs = documentIDs }
                    });
                });
            }

            _runtimeTimer.Stop();
            IsJobCurrentlyRunning = false;
            _logger.Trace(string.Format("[Portal 2] [{0}] Portal 2 document download finished. Elapsed Runtime [{1}]", _syncJobName, _runtimeTimer.Elapsed));
        }


        private List<Contact> GetPortal2Contacts()
        {
            var contacts = new List<Contact>();
            try
            {
                // A repository is created per call and disposed by the using block once ToList has
                // materialized the contacts.
                using (var contactRepository = _contactFactory())
                {
                    contacts = contactRepository
                        .Get(db => db.tblContacts)
                        .Where(x => x.TaxEntityID != 0)
                        .ToList();
                }
            }
            catch (Exception ex)
            {
                _logger.Debug(string.Format("[Portal 2] [" + _syncJobName + "] Failed to get contacts. Logging exception."), ex);
                // Rethrown, so a contact lookup failure ends JobTask before any document is
                // downloaded.
                throw ex;
            }

            return contacts;
        }


        /// <summary>
        /// Writes the document under a name that does not clash with an existing file. Only if
        /// every FileSize byte arrived does it save the record and report the final name back to
        /// the portal. Any exception is logged and turns into 0.
        /// </summary>
        private int DownloadPortal2Doc(DocumentDTO portal2Doc, int contactID) //Returns new doc id 
        {
            string path = string.Empty;
            bool isFullyDownloaded = true;
            try
            {
                string pathFolder = LinqLayer.Utility.GetDocumentFolderPath(contactID, 0, 0, 0, 0, false);
                string fileName = portal2Doc.FileName;
                // Splitting on invalid file name characters and joining the pieces removes those
                // characters, e.g. "a:b?.pdf" becomes "ab.pdf".
                fileName = string.Concat(fileName.Split(Path.GetInvalidFileNameChars()));

                // Plain concatenation, so the file lands inside the folder only when pathFolder
                // ends with a directory separator.
                path = pathFolder + fileName;

                //check for existing file and create new name if necessary
                if (FileExists(path))
                {
                    // Braces are doubled because the name becomes a format string below; without
                    // this a name containing "{" would make string.Format throw.
                    fileName = fileName.Replace("{", "{{").Replace("}", "}}");
                    // The counter goes before the last dot: "report.v2.pdf" becomes
                    // "report.v2({0}).pdf", tried as "report.v2(1).pdf", "report.v2(2).pdf" and so
                    // on. A name with no dot, such as "notes", becomes "notes(1)".
                    int fIndex = fileName.LastIndexOf(".");
                    if (fIndex == -1)
                        fileName += "({0})";
                    else
                        fileName = fileName.Substring(0, fIndex) + "({0})." + fileName.Substring(fIndex + 1, fileName.Length - (fIndex + 1));

                    int n = 1;
                    while (true)
                    {
                        string newFileName = string.Format(fileName, n);
                        string newPath = pathFolder + newFileName;
                        if (!FileExists(newPath))
                        {
                            path = newPath;
                            fileName = newFileName;
                            break;
                        }
                        n++;
                    }
                }

                //Stream download from url to path.
                _logger.Trace(string.Format("[Portal 2] [{0}] Starting download for ID:{1} TaxEntityID:{2}: {3}, isUploading:{4}, size:{5} ", _syncJobName, portal2Doc.ID, portal2Doc.TaxEntity_ID, portal2Doc.FileName, portal2Doc.IsUploading, portal2Doc.FileSize));
                using (var stream = Manager.Instance.DownloadDocument(portal2Doc.DownloadURL))
                {
                    // FileMode.CreateNew fails if the path has been created since it was checked,
                    // so an existing file is never written into.
                    using (var fileStream = new FileStream(path, FileMode.CreateNew))
                    {
                        int bytesRead = 0;
                        // A FileSize of 0 skips the loop, leaving an empty file that counts as
                        // complete. The count is checked only between reads, so the last chunk is
                        // written whole even if it passes FileSize. A stream that ends early marks
                        // the download incomplete; no record is made and the partial file stays on
                        // disk.
                        while (bytesRead < portal2Doc.FileSize)
                        {
                            int chunkSize = 8192;
                            byte[] buffer = new byte[chunkSize];
                            int byteChunk = stream.Read(buffer, 0, buffer.Length);
                            if (byteChunk == 0)
                            {
                                _logger.Trace(string.Format("[Portal 2] [{0}] FileStream ended: Read {1} of {2}", _syncJobName, bytesRead, portal2Doc.FileSize));
                                if (bytesRead < portal2Doc.FileSize)
                                    isFullyDownloaded = false;
                                break;
                            }
                            fileStream.Write(buffer, 0, byteChunk);
                            fileStream.Flush();
                            bytesRead += byteChunk;
                        }
                        fileStream.Close();

                    }
                }
                if (isFullyDownloaded)
                {
                    _logger.Trace(string.Format("[Portal 2] [" + _syncJobName + "] Creating new OT doc."));

                    // One save at a time: the company's one DocManager holds one data context.
                    LinqLayer.Document newDoc;
                    lock (_docManager)
                    {
                        newDoc = _docManager.AddNew();
                        FileInfo fileInfo = new FileInfo(path);

                        if (portal2Doc.DocumentCategory_ID != null && portal2Doc.DocumentCategory_ID != 0)
                        {
                            // The portal category is mapped to a local file type through the
                            // valtblFileType row whose PortalID matches; a null or 0 category
                            // leaves FileTypeID as AddNew set it.
                            newDoc.FileTypeID = (int?)LinqLayer.Utility.DLookup("fldFileTypeID", "valtblFileType", string.Format("PortalID = {0}", portal2Doc.DocumentCategory_ID.Value));
                        }
                        newDoc.FileName = fileInfo.Name;
                        // Extension is kept to at most 16 characters, dot included.
                        newDoc.FileExtension = (fileInfo.Extension.Length > 16) ? fileInfo.Extension.Substring(0, 16) : fileInfo.Extension;
                        newDoc.DocumentPath = path;
                        newDoc.ContactID = contactID;
                        newDoc.EmployeeID = 0;
                        newDoc.Portal2ID = portal2Doc.ID;
                        newDoc.Year = portal2Doc.Year;
                        newDoc.ProjectID = portal2Doc.Project_ID;

                        _docManager.Save(newDoc);
                    }

                    // Reports the name actually written, which may carry a "(n)" suffix, and only
                    // after the record has been saved.
                    Manager.Instance.UpdateDocumentDetails(portal2Doc.TaxEntity_ID, portal2Doc.ID, fileName, false, portal2Doc.Year, portal2Doc.DocumentCategory_ID, portal2Doc.Project_ID);
                    // DocumentID is read after Save has run on the record.
                    return newDoc.DocumentID;
                }
                else
                {
                    _logger.Error(string.Format("[Portal 2] [" + _syncJobName + "] Failed to read full stream. New doc cannot be created."));
                }
            }
            catch (Exception ex)
            {
                _logger.Debug(string.Format("[Portal 2] [" + _syncJobName + "] Failed to download doc bytes or create new doc in OT."), ex);
            }

            return 0;
        }

        private bool FileExists(string path)
        {
            return System.IO.File.Exists(path);
        }

        private bool JobCondition()
        {
            // Each test short-circuits, so the company cache and the authentication call are
            // reached only once the run time has come. The authentication task is waited on
            // synchronously because the condition must return a plain bool.
            bool jobValid = DateTime.Now >= _nextJobRunTime;
            jobValid = jobValid && MyCompany.get_Cache(-1).MyCompany2.Portal2AutoDownloadEnabled;
			jobValid = jobValid && Manager.Instance.IsPortal2Authenticated().GetAwaiter().GetResult();
			if (jobValid)
            {
                _logger.Trace(string.Format("[Portal 2] [{0}] Condition for portal 2 document download job is true. Job will start to run.", _syncJobName));
            }
            return jobValid;
        }
    }
}
