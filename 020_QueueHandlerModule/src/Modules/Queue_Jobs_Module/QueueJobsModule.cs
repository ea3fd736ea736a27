using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.CompilerServices;
using Common.Logging;
using LinqLayer;
using static LinqLayer.MyCompany;
using Newtonsoft.Json;
#region Injected using statements
using AlneBex.DAL.Optimizations;
using AlneBex.DAL.Repositories.MyCompany;
using QueueHandler.Module.Classes;
using QueueHandler.Module.Enums;
#endregion

namespace QueueHandler.Module.Modules.Queue_Jobs_Module
{
    /// <summary>
    /// This class is meant to be the only one to access the Queue Job File. It handles all the row based operations for it.
    /// </summary>
    public class QueueJobsModule : IQueueJobsModule
    {
        #region Private Fields

        private readonly ILog _logger;
        private readonly IMyCompany1Repository _myCompany1Repository;

        /// <summary>
        /// IOLock serializes single file reads and writes. QueueJobLock makes each read, change and
        /// write sequence atomic so two concurrent adds cannot overwrite each other.
        /// </summary>
        private readonly object IOLock;
        private readonly object QueueJobLock;

        private readonly string jobDirectoryLocation;
        private readonly string JobFileLocation;

        #endregion

        #region Private Properties

        /// <summary>
        /// Each get re-reads and deserializes the whole file, so callers work on a fresh copy, not
        /// a shared list.
        /// </summary>
        private List<QueueJob> JobsFromQueueFile
        {
            get
            {
                lock (IOLock)
                {
                    try
                    {
                        // A missing file gives an empty list. An unreadable or corrupt file
                        // throws, so the next write cannot replace jobs that could not be read.
                        return JsonConvert.DeserializeObject<List<QueueJob>>(File.ReadAllText(JobFileLocation));
                    }
                    catch (FileNotFoundException)
                    {
                        return new List<QueueJob>();
                    }
                    catch (DirectoryNotFoundException)
                    {
                        return new List<QueueJob>();
                    }
                }
            }
            set
            {
                lock (IOLock)
                {
                    try
                    {
                        if (!Directory.Exists(jobDirectoryLocation))
                            Directory.CreateDirectory(jobDirectoryLocation);

                        // Write failures are only logged. AddQueueJob detects them by reading the
                        // file back.
                        File.WriteAllText(JobFileLocation, JsonConvert.SerializeObject(value));
                    }
                    catch (Exception e)
                    {
                        _logger.Error("Could not write to " + JobFileLocation, e);
                    }
                }
            }
        }

        #endregion

        #region Constructors

        public QueueJobsModule(ILoggerFactoryAdapter loggerFactory, IMyCompany1Repository myCompany1Repository)
        {
            _logger = loggerFactory.GetLogger(GetType());
            _myCompany1Repository = myCompany1Repository;

            IOLock = new object();
            QueueJobLock = new object();

            // The company row with ID 0 names the file, so each company gets its own queue file.
            // If that row is missing, the next line throws and the module cannot be constructed.
            MyCompanyInfo1 myCompanyInfo =
                _myCompany1Repository.Get(x => x.tblMyCompanyInfos.Where(y => y.fldCompanyID == 0), null, null).FirstOrDefault();

            var companyName = MakeFileNameFriendly(myCompanyInfo.CompanyName);
            // For example, "A/B Co" becomes %TEMP%\PelriNor\A_B Co\A_B Co-JobsQueueFile.json.
            jobDirectoryLocation = Path.Combine(Path.GetTempPath(), @"PelriNor\" + companyName);
            JobFileLocation = Path.Combine(jobDirectoryLocation, companyName + "-" + "JobsQueueFile.json");

            _logger.Trace("Queue File Location: " + JobFileLocation);
        }

        #endregion

        #region Public Methods

        /// <summary>
        /// This gets called by a queue handler which is seperate of a job scheduler.
        /// </summary>
        /// <param name="queueJob"></param>
        /// <returns></returns>
        public bool AddQueueJob(QueueJob queueJob)
        {
            lock (QueueJobLock)
            {
                List<QueueJob> jobs = JobsFromQueueFile;
                // The ID is the current local time as an OLE Automation date, a fractional day
                // count. An ID already in the queue is moved to the next larger value so IDs
                // stay unique.
                queueJob.ID = DateTime.Now.ToOADate();
                while (jobs.Any(x => x.ID == queueJob.ID))
                    queueJob.ID = BitConverter.Int64BitsToDouble(BitConverter.DoubleToInt64Bits(queueJob.ID) + 1);
                jobs.Add(queueJob);

                JobsFromQueueFile = jobs;

                // The file is re-read to confirm the write actually landed. A write that failed
                // quietly shows up here as false.
                var queueStatusSave = JobsFromQueueFile.Any(x => x.ID == queueJob.ID);

                _logger.Trace(string.Format("Job:{0} Added to queue", queueJob.ID));
                return queueStatusSave;
            }
        }

        /// <summary>
        /// This is called when a job has ran and was a success.
        /// </summary>
        /// <param name="ID"></param>
        public void RemoveJobFromQueue(double ID)
        {
            lock (QueueJobLock)
            {
                List<QueueJob> jobs = JobsFromQueueFile;
                // Only the first job with this ID is removed. An unknown ID removes nothing,
                // because List.Remove(null) returns false; the file is rewritten either way.
                jobs.Remove(jobs.FirstOrDefault(x => x.ID == ID));

                JobsFromQueueFile = jobs;

                _logger.Trace(string.Format("Job:{0} Removed from queue", ID));
            }
        }

        /// <summary>
        /// This reads without QueueJobLock, so it returns a snapshot that may miss jobs added right
        /// afterwards.
        /// </summary>
        public List<QueueJob> GetQueueJobs(QueueJobType queueJobType)
        {
            return JobsFromQueueFile.Where(x => x.JobType == queueJobType).ToList();
        }

        #endregion

        #region Private Methods

        private string MakeFileNameFriendly(string s)
        {
            // Each invalid file-name character is replaced with '_' so the company name can be
            // used as both folder and file name.
            foreach (var c in Path.GetInvalidFileNameChars())
            {
                s = s.Replace(c, '_');
            }

            return s;
        }

        #endregion
    }
}
