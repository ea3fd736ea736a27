/*
 * Runs a polling loop that, about once every fifteen minutes, reads a list of connection folders.
 * For each one it loads the enabled reminder intervals, collects the schedule items that are due,
 * and sends them as texts and emails through the notification hub service. Start drives the cycle:
 * SetUp creates fresh state, then for each connection SetConnection, LoadIntervals, PopulateQueue,
 * ProcessQueue and WriteProcessLog run in that order. These steps all share the queue, myReminder,
 * currentTime and the log strings held in fields. Failed items are counted per cycle so the
 * reported send totals leave them out, and progress is gathered into one text that is written to
 * the event log.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Diagnostics;
using System.Threading;
using LinqLayer;
using AutoReminderEngine.NotificationHubService;
using TextMessage = AutoReminderEngine.NotificationHubService.TextMessage;
using System.Data.SqlClient;
using TXTextControl;
using System.Windows.Forms;


namespace AutoReminderEngine.Classes
{
    public class AutoEngine
    {
        /// <summary>
        /// Event log that WriteLog and WriteToEventViewer write to; while it is null, both methods
        /// drop their messages.
        /// </summary>
        public EventLog MyLog { get { return _myLog; } set { _myLog = value; } }
        /// <summary>
        /// Set from the constructor's consoleOutput flag; it is passed to AutoReminder and turns on
        /// console output in GetTemplateType.
        /// </summary>
        private bool testing;
        private const string DELIVERY_EMAIL = "fldEmailAddress";

        /// <summary>
        /// When non-empty, GenerateServiceMessage sends every email to this address instead of the
        /// contact's address.
        /// </summary>
        private string overrideEmail = "";
        private bool HourTestMode = true;
        /// <summary>
        /// Copied into the UseHtmlBody of each EmailMessage.
        /// </summary>
        private bool useHtmlBody = true;

        /// <summary>
        /// Accumulates progress text for one connection: SetConnection starts it, PopulateQueue and
        /// ProcessQueue append to it, and ProcessQueue clears it after logging.
        /// </summary>
        string checkString = "";

        private string[] folderStore = new string[] { "" };
        private bool TimeSynced = false;
        /// <summary>
        /// The event is reset or set from the value being assigned, so Start waits on it while
        /// StopRequest is true.
        /// </summary>
        public bool StopRequest { get { return _stopRequest; } set { if (value) { mre.Reset(); } else { mre.Set(); } _stopRequest = value; } }
        public bool StopSignal { get { return _stopSignal; } set { _stopSignal = value; } }
        /// <summary>
        /// Created on first use with images stored as Base64 and CSS inline, so the HTML saved by
        /// GenerateTemplateViews carries its images and styles inside the markup.
        /// </summary>
        public SaveSettings Settings { get { if (_settings == null) { _settings = new SaveSettings(); _settings.ImageSaveMode = ImageSaveMode.Base64; _settings.CssSaveMode = CssSaveMode.Inline; } return _settings; } }
        /// <summary>
        /// Recreated whenever it is missing or disposed. GenerateTemplateViews disposes it after
        /// each pass, so every pass works on a new control, and CreateControl makes the handle that
        /// Invoke needs.
        /// </summary>
        public TextControl VirtualHTMLControl
        {
            get
            { if (_VirtualHTMLControl == null || _VirtualHTMLControl.IsDisposed) { _VirtualHTMLControl = new TextControl(); _VirtualHTMLControl.CreateControl(); } return _VirtualHTMLControl; }
        }


        /// <summary>
        /// Per-cycle counts of texts and emails that failed; ProcessQueue subtracts them from the
        /// queued counts when it reports. SetUp resets them.
        /// </summary>
        private int crashTextAdjustment;
        private int crashEmailAdjustment;

        /// <summary>
        /// Log text for the whole cycle, built by BuildEventLog. Each WriteToEventViewer call
        /// writes all of it, and SetUp empties it.
        /// </summary>
        private string LogString = "";
        /// <summary>
        /// Supplied by the caller. StopRequest resets and sets it, and Start blocks on it while
        /// paused and also uses it for the one-minute sleep.
        /// </summary>
        private ManualResetEvent mre;
        private List<string> myAccounts;
        private AutoReminder myReminder;

        private TimeSpan testSleepInterval = new TimeSpan(0, 0, 5);//5 Seconds, used for testing
        private TimeSpan actualSleepInterval = new TimeSpan(0, 1, 0); //1 minute
        DateTime previousTime = new DateTime();
        DateTime currentTime = new DateTime();//The time starting the evaluation, rounded down to 15 minutes
        List<ScheduleItem> queue;

        /// <summary>
        /// CheckPrevious and CheckLastProcessed start at DateTime.MinValue, so the first pass of
        /// Start passes both time checks and processes at once.
        /// </summary>
        DateTime CheckPrevious = new DateTime();
        TimeSpan CheckSpan;
        TimeSpan ONE_MINUTE = new TimeSpan(0, 1, 0);
        TimeSpan SLEEP_UNIT = new TimeSpan(100L);
        TimeSpan FIFTEEN_MINUTES = new TimeSpan(0, 15, 0);
        DateTime CheckLastProcessed = new DateTime();

        private EventLog _myLog;
        private bool _stopRequest;
        private bool _stopSignal;
        private SaveSettings _settings;
        private TextControl _VirtualHTMLControl;


        /// <summary>
        /// Start replaces currentTime on every cycle, and sleepInterval only fills
        /// testSleepInterval.
        /// </summary>
        public AutoEngine(TimeSpan sleepInterval, DateTime startTime, ManualResetEvent mre, bool consoleOutput = false, bool useHourTestMode = true)
        {
            testSleepInterval = sleepInterval;
            currentTime = startTime;
            testing = consoleOutput;
            HourTestMode = useHourTestMode;
            CheckPrevious = new DateTime();
            this.mre = mre;
        }
        /// <summary>
        /// Runs until StopSignal is set, checking once a minute, and does work only when fifteen
        /// minutes have passed since the quarter hour of the last successful cycle. For example, a
        /// cycle finishing at 10:37 stores 10:30, so the next cycle starts at the first check at or
        /// after 10:45.
        /// </summary>
        public void Start()
        {
            previousTime = new DateTime();
            while (true)
            {
                // While paused, the thread blocks here until StopRequest is set to false, which
                // signals the event.
                if (StopRequest)
                {
                    mre.WaitOne();
                }

                // This is checked after the pause, so setting StopSignal while paused ends the
                // loop only once the engine is resumed.
                if (StopSignal)
                {
                    break;
                }

                // The wait at the bottom returns early whenever the event is signalled; this test
                // keeps work to at most once per minute.
                CheckSpan = DateTime.Now - CheckPrevious;
                if (CheckSpan >= ONE_MINUTE)
                {
                    //We have waited at least a minute
                    currentTime = DateTime.Now;
                    if (currentTime - CheckLastProcessed >= FIFTEEN_MINUTES)
                    {
                        try
                        {
                            // SetUp must come first, because it creates the queue and myReminder
                            // that every later step uses.
                            SetUp();
                            myAccounts = AccountDetails.GetDetails();
                            // All connections in one cycle share the same quarter-hour time; a
                            // cycle starting at 10:37:20 looks for events due relative to
                            // 10:30:00.
                            currentTime = RoundDownCurrentTime();
                            WriteFindLog(myAccounts);
                            foreach (string connection in myAccounts)
                            {

                                // The order matters: SetConnection points myReminder at this
                                // connection before the intervals load, the queue is then filled
                                // from those intervals, and ProcessQueue sends and clears it.
                                SetConnection(connection);
                                LoadIntervals();
                                PopulateQueue();
                                ProcessQueue();
                                WriteProcessLog();
                            }
                            // Set only when every connection completes. After an exception this
                            // line is skipped, so the next minute's check retries the whole cycle.
                            CheckLastProcessed = RoundDownCurrentTime();
                            CleanUp();
                        }
                        catch (Exception ex)
                        {
                            // Any failure ends the cycle for all remaining connections. CleanUp is
                            // skipped, but SetUp rebuilds the state on the next attempt.
                            WriteToEventViewer(ex.ToString());
                        }
                    }
                    CheckPrevious = DateTime.Now;
                }

                // Sleeps for up to one minute, returning early if the event is signalled.
                mre.WaitOne(ONE_MINUTE);
            }
        }

        /// <summary>
        /// Creates fresh per-cycle state; the failure counters and LogString are reset once per
        /// cycle, not once per connection.
        /// </summary>
        private void SetUp()
        {
            queue = new List<ScheduleItem>();
            myReminder = new AutoReminder(testing);
            LogString = "";
            crashTextAdjustment = 0;
            crashEmailAdjustment = 0;
        }

        /// <summary>
        /// Drops the objects of a cycle; Start calls this only after a cycle completes without an
        /// exception.
        /// </summary>
        private void CleanUp()
        {
            queue = null;
            myReminder.CleanUp();
            myReminder = null;
            myAccounts = null;

        }

        /// <summary>
        /// When args is given, logMessage is used as a string.Format pattern; without args the text
        /// is written as is, so braces in it need no escaping. Nothing is written while MyLog is
        /// null.
        /// </summary>
        public void WriteLog(EventLogEntryType myType, string logMessage, string[] args = null)
        {
            string message = "";
            if (args != null)
            {
                message = string.Format(logMessage, args);
            }
            else
            {
                message = logMessage;
            }

            if (MyLog != null)
            {
                MyLog.WriteEntry(message, myType);
            }
        }

        /// <summary>
        /// Appends to the shared queue the items due under each enabled reminder of one interval,
        /// and returns that same list. Email reminders use numbers 1 to 3, while the text reminder
        /// is fetched with number 3 and isEmail false.
        /// </summary>
        public List<ScheduleItem> PopulateQueue(AutoReminderInterval interval, DateTime currentTime)
        {
            checkString += string.Format("Checking Event Type: {0} \n", interval.EventType);
            if (interval.FirstEnabled)
            {
                queue.AddRange(myReminder.GetFilteredSchedule(interval.CompanyID, interval.EventType, interval.FirstIntervalType, interval.FirstAmount, currentTime, 1, true));
            }
            if (interval.SecondEnabled)
            {
                queue.AddRange(myReminder.GetFilteredSchedule(interval.CompanyID, interval.EventType, interval.SecondIntervalType, interval.SecondAmount, currentTime, 2, true));
            }
            if (interval.ThirdEnabled)
            {
                queue.AddRange(myReminder.GetFilteredSchedule(interval.CompanyID, interval.EventType, interval.ThirdIntervalType, interval.ThirdAmount, currentTime, 3, true));
            }
            if (interval.TextEnabled)
            {
                queue.AddRange(myReminder.GetFilteredSchedule(interval.CompanyID, interval.EventType, interval.TextIntervalType, interval.TextAmount, currentTime, 3, false));
            }
            return queue;
        }
        private void LoadIntervals()
        {
            myReminder.LoadIntervals();
        }
        /// <summary>
        /// Queues items for every interval that LoadIntervals loaded, all against the same rounded
        /// currentTime.
        /// </summary>
        private void PopulateQueue()
        {

            foreach (AutoReminderInterval interval in myReminder.Intervals)
            {
                PopulateQueue(interval, currentTime);
            }


        }
        /// <summary>
        /// Adds a log row with -1 for the schedule, sender and reminder to record that this
        /// connection was processed.
        /// </summary>
        private void WriteProcessLog()
        {
            myReminder.AddLog(-1, -1, -1, "Ran Process for " + currentTime.ToString(), "", "");
        }
        /// <summary>
        /// Adds one "Instance Found" line per connection to LogString under the Service tag;
        /// nothing is written until WriteToEventViewer runs.
        /// </summary>
        private void WriteFindLog(List<string> myAccounts)
        {
            string founds = "";
            foreach (string account in myAccounts)
            {
                founds += string.Format("Instance Found {0}\n", account);

            }
            BuildEventLog(founds, EventIDType.Service);
        }
        /// <summary>
        /// The first call rounds the present time down to a quarter hour and sets TimeSynced. Later
        /// calls set currentTime to the present time plus fifteen minutes, without rounding.
        /// </summary>
        private void UpdateTime()
        {
            currentTime = DateTime.Now;

            DateTime temp = currentTime.AddHours(1);
            temp = temp.AddMinutes(-currentTime.Minute);
            temp.AddSeconds(-currentTime.Second);

            previousTime = currentTime;

            if (TimeSynced)
            {
                currentTime = currentTime.Add(FIFTEEN_MINUTES);
            }
            else
            {
                currentTime = RoundDownCurrentTime();
                TimeSynced = true;
            }
        }
        /// <summary>
        /// Builds one message per scheduled text and sends them all to the hub in one call. Each
        /// item looks up its interval to format the text with the event start and the contact's
        /// name. Items whose contact has a blank phone number are skipped without being counted as
        /// failures.
        /// </summary>
        private void SendServiceTexts(IEnumerable<ScheduleItem> myTexts, CompanyInfo myInfo)
        {
            //Generate Service Messages and send them to hub;
            if (myTexts.Count() > 0)
            {
                List<TextMessage> serviceMessages = new List<TextMessage>();
                foreach (ScheduleItem scheduleItem in myTexts)
                {
                    try
                    {
                        // If no interval matches the company and type, myInterval is null and the
                        // GetTextMessage call below throws, so the item is counted in
                        // crashTextAdjustment.
                        AutoReminderInterval myInterval = new AutoReminderIntervalManager(scheduleItem.CompanyID.ToString(), scheduleItem.TypeID.Value).FirstOrDefault();
                        // Joins the schedule's begin date and begin time as text in the current
                        // culture and parses them back into one DateTime.
                        DateTime eventStart = DateTime.Parse(scheduleItem.BeginDate.Value.ToShortDateString() + " " + scheduleItem.BeginTime.Value.ToShortTimeString());
                        AutoReminderContact myContact = AutoReminderContact.GetContact(scheduleItem.ReminderContactID, scheduleItem.ReminderContactType);
                        string textMessage = myInterval.GetTextMessage(eventStart, myContact.FirstName, myContact.LastName);
                        if (myContact.Phone.Trim().Length > 0)
                        {
                            serviceMessages.Add(new TextMessage() { ID = Guid.NewGuid().ToString("N"), TextData = textMessage, SendTo = myContact.Phone });
                            // The log row is written when the message is queued, before the hub
                            // call, so it exists even if sending fails.
                            myReminder.AddLog(scheduleItem.ScheduleID, -1, scheduleItem.ReminderNum, textMessage, "", myContact.Phone);
                        }
                    }
                    catch (Exception ex)
                    {
                        WriteToEventViewer(ex.ToString() + string.Format(" ScheduleID: {0} | ContactID: {1} | ContactType: {2} |ReminderNum: {3} ", scheduleItem.ScheduleID, scheduleItem.ContactID, scheduleItem.ReminderContactType, scheduleItem.ReminderNum));
                        // Counted so that the reported total leaves out items that could not be
                        // built.
                        crashTextAdjustment++;
                    }
                }
                //Send everything to notification hub

                try
                {
                    if (serviceMessages.Count > 0)
                    {
                        NotificationServiceClient client = new NotificationServiceClient();
                        client.SendTextMessage(serviceMessages.ToArray(), myInfo.CompanyName, myInfo.CompanyID, true);
                    }
                }
                catch (Exception ex)
                {
                    WriteToEventViewer("Error with sending text data to Notification Hub. " + ex.ToString());
                    // A failed hub call replaces the counter with the full count, so with 5 queued
                    // texts ProcessQueue reports 0 to send.
                    crashTextAdjustment = myTexts.Count();
                }
            }
        }
        /// <summary>
        /// Builds one email per scheduled item from the template that matches its reminder number
        /// and sends them to the hub in one call. Failures are counted in crashEmailAdjustment in
        /// the same way as for texts.
        /// </summary>
        private void SendServiceEmails(IEnumerable<ScheduleItem> myEmails, CompanyInfo myInfo)
        {
            if (myEmails.Count() > 0)
            {
                List<EmailMessage> serviceMessages = new List<EmailMessage>();
                foreach (ScheduleItem scheduleItem in myEmails)
                {
                    try
                    {
                        TemplateTypes templateType = GetTemplateType(scheduleItem);
                        EmailTemplateManager managerForCompany = GetManager(scheduleItem);
                        // GetTemplate uses First, so if the company has no matching standard
                        // template this throws and the item is counted as failed.
                        EmailTemplate templateForEvent = GetTemplate(managerForCompany, templateType);
                        AutoReminderContact myContact = AutoReminderContact.GetContact(scheduleItem.ReminderContactID, scheduleItem.ReminderContactType);
                        if (myContact != null)
                        {
                            // A contact whose lowercased names match these two values makes this
                            // item throw, and it is counted as failed.
                            if (myContact.FirstName.ToLower() == "zzyzxcrash" && myContact.LastName.ToLower() == "123456789abcdef")
                            {
                                throw new Exception("Unable to comprehend zzyzx");
                            }
                            if (myContact.Email.Trim().Length > 0)
                            {
                                // Only the part of the stored address before the first '#' is
                                // used.
                                EmailMessage message = GenerateServiceMessage(scheduleItem, templateType, myContact.Email.Split('#')[0]);
                                // After the message is built, this re-renders the company's stored
                                // template through the TextControl and saves it.
                                templateForEvent = GenerateTemplateViews(managerForCompany, templateForEvent);
                                serviceMessages.Add(message);
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        WriteToEventViewer(ex.ToString() + " ScheduleID: " + scheduleItem.ScheduleID);
                        crashEmailAdjustment++;
                    }
                }
                //Send everything to notification hub

                try
                {
                    if (serviceMessages.Count > 0)
                    {
                        NotificationServiceClient client = new NotificationServiceClient();
                        client.SendEmail(serviceMessages.ToArray(), myInfo.CompanyName, myInfo.CompanyID);
                    }
                }
                catch (Exception ex)
                {
                    WriteToEventViewer("Error with sending email data to Notification Hub. " + ex.ToString());
                    // As on the text path, a failed hub call sets the counter to the full email
                    // count, so 0 is reported.
                    crashEmailAdjustment = myEmails.Count();
                }
            }
        }
        /// <summary>
        /// Splits the queue by the isText and isEmail flags and sends each group. It then appends
        /// the result counts to checkString and writes the whole LogString as an Information entry.
        /// Finally the queue and checkString are emptied for the next connection.
        /// </summary>
        private void ProcessQueue()
        {

            if (queue != null)
            {
                if (queue.Count > 0)
                {
                    CompanyInfo companyInfo = myReminder.GetInfo();
                    List<ScheduleItem> texts = queue.Where(x => x.isText == true).ToList();
                    List<ScheduleItem> emails = queue.Where(x => x.isEmail == true).ToList();
                    SendServiceTexts(texts, companyInfo);
                    SendServiceEmails(emails, companyInfo);
                    // Reported counts are queued items minus failed ones: 10 emails with 2 that
                    // threw gives "Result: 8 Emails to send".
                    checkString += string.Format("Result: {0} Emails to send\n", emails.Count - crashEmailAdjustment);
                    checkString += string.Format("Result: {0} Texts to send\n", texts.Count - crashTextAdjustment);
                    BuildEventLog(checkString, EventIDType.Process);
                    WriteToEventViewer();
                }
            }
            checkString = "";
            // PopulateQueue only appends, so without this clear the next connection would resend
            // this connection's items.
            queue.Clear();
        }
        /// <summary>
        /// Passes sqlCon to LinqLayer's ForceOverrideSQLConnectionString, the same call
        /// SetConnection makes directly.
        /// </summary>
        private void SetLinqLayer(string sqlCon)
        {
            Utility.ForceOverrideSQLConnectionString(sqlCon);
        }
        /// <summary>
        /// Prefixes the text with the name of the event ID. Entries are joined with no separator,
        /// so callers end their text with a newline.
        /// </summary>
        private void BuildEventLog(object log, EventIDType eventID)
        {
            LogString += string.Format("{0}: {1}", eventID, log.ToString());
        }
        /// <summary>
        /// Writes the whole accumulated LogString with event ID 1. A non-empty errorMessage is
        /// appended after "Error: " and changes the entry type to Error.
        /// </summary>
        private void WriteToEventViewer(string errorMessage = "")
        {
            EventLogEntryType type = EventLogEntryType.Information;
            string result = LogString;
            if (errorMessage.Length > 0)
            {
                type = EventLogEntryType.Error;
                result = result + "Error: " + errorMessage;
            }
            if (this.MyLog != null)
            {
                this.MyLog.WriteEntry(result, type, 1);
            }

        }
        /// <summary>
        /// myFolder names a registry folder read by RegistryHelper; its SQL settings become
        /// myReminder's connection string and are also passed to
        /// Utility.ForceOverrideSQLConnectionString. checkString restarts here, so each
        /// connection's progress text begins with its name.
        /// </summary>
        private void SetConnection(string myFolder)
        {
            checkString = string.Format("Connection Set To: {0}\n", myFolder);
            RegistrySettings.UseFakeReg = true;
            myReminder.sqlCon = RegistryHelper.CreateSQLConfigFromRegistry(myFolder).SqlConnectionStringFromConfig().ConnectionString;
            Utility.ForceOverrideSQLConnectionString(myReminder.sqlCon);
        }

        /// <summary>
        /// Rounds the present time down to the quarter hour, not the currentTime field.
        /// </summary>
        public DateTime RoundDownCurrentTime()
        {
            return RoundDownTime(DateTime.Now);
        }
        /// <summary>
        /// Maps minutes 0–14, 15–29, 30–44 and 45–59 to 0, 15, 30 and 45 and drops the seconds, so
        /// 10:37:42 becomes 10:30:00.
        /// </summary>
        public DateTime RoundDownTime(DateTime myDate)
        {
            int minute = 0;
            if (myDate.Minute >= 15 && myDate.Minute <= 29)
            {
                minute = 15;
            }
            else if (myDate.Minute >= 30 && myDate.Minute <= 44)
            {
                minute = 30;
            }
            if (myDate.Minute >= 45 && myDate.Minute <= 59)
            {
                minute = 45;
            }
            return new DateTime(myDate.Year, myDate.Month, myDate.Day, myDate.Hour, minute, 0);
        }

        //EMAIL RELATED FUNCTIONS
        private EmailTemplate GenerateTemplateViews(EmailTemplateManager myManager, EmailTemplate myTemplate)
        {
            string viewHtml = "";
            string viewPlain = "";
            string viewHtmlClose = "";
            string viewPlainClose = "";
            for (int i = 0; i < 2; i++)
            {
                try
                {
                    VirtualHTMLControl.Invoke(new Action(() => VirtualHTMLControl.Load(myTemplate.EmailBodyHTML, StringStreamType.HTMLFormat)));
                    VirtualHTMLControl.Invoke(new Action(() => VirtualHTMLControl.Save(out viewPlain, StringStreamType.PlainText, Settings)));
                    VirtualHTMLControl.Invoke(new Action(() => VirtualHTMLControl.Save(out viewHtml, StringStreamType.HTMLFormat, Settings)));

                    VirtualHTMLControl.Invoke(new Action(() => VirtualHTMLControl.Load(myTemplate.EmailClosingHTML, StringStreamType.HTMLFormat)));
                    VirtualHTMLControl.Invoke(new Action(() => VirtualHTMLControl.Save(out viewPlainClose, StringStreamType.PlainText, Settings)));
                    VirtualHTMLControl.Invoke(new Action(() => VirtualHTMLControl.Save(out viewHtmlClose, StringStreamType.HTMLFormat, Settings)));

                    // Disposing here makes the next VirtualHTMLControl access build a new control.
                    // The field is used directly so the getter does not create a control just to
                    // dispose it.
                    _VirtualHTMLControl.Dispose();

                    myTemplate.EmailBody = viewPlain;
                    myTemplate.EmailBodyHTML = viewHtml;
                    myTemplate.EmailClosing = viewPlainClose;
                    myTemplate.EmailClosingHTML = viewHtmlClose;
                    myManager.Save();
                }
                catch (Exception)
                {
                }
            }
            return myTemplate;
        }
        private EmailTemplateManager GetManager(ScheduleItem myEvent)
        {
            // A new manager is created for each call, loading the company's Standard templates.
            return new EmailTemplateManager(myEvent.CompanyID, LinqLayer.EmailTemplateManager.TemplateType.Standard);
        }
        private EmailTemplate GetTemplate(EmailTemplateManager myTemplateManager, TemplateTypes myType)
        {
            return myTemplateManager.Where(x => x.StandardTemplateID == myType).First();
        }
        /// <summary>
        /// Renders the email for the contact through TemplateGeneratorManager, passing schedule_id
        /// as template data. It copies the sender, subject and bodies into a new hub message with a
        /// new GUID as its ID. The log row stores the HTML body, the sender, and the recipient and
        /// subject as tagged text.
        /// </summary>
        private EmailMessage GenerateServiceMessage(ScheduleItem myEvent, TemplateTypes myType, string email)
        {
            TemplateData data = new TemplateData();
            data.Add("schedule_id", myEvent.ScheduleID);
            ITemplate result = TemplateGeneratorManager.CreateEmail(myEvent.ContactID, "contact_id", myType, data);

            EmailMessage message = new EmailMessage();

            message.From = result.EmailFrom;
            message.FromDisplay = result.EmailFromDisplay;
            message.Subject = result.Subject;
            message.TextBody = result.TextBody;
            message.HtmlBody = result.HTMLBody;
            message.UseHtmlBody = useHtmlBody;
            message.ID = Guid.NewGuid().ToString("N");

            if (overrideEmail.Length > 0)
            {
                message.To = overrideEmail;
            }
            else
            {
                message.To = email;
            }
            
            string logFrom = string.Format("<to>{0}</to><subject>{1}</subject>", message.To, message.Subject);

            myReminder.AddLog(myEvent.ScheduleID, -1, myEvent.ReminderNum, message.HtmlBody, result.EmailFrom, logFrom);//Email
            return message;
        }
        /// <summary>
        /// ReminderNum 1 and 2 map to their own templates; every other number, including 0 and
        /// negative numbers, uses the third reminder template.
        /// </summary>
        private TemplateTypes GetTemplateType(ScheduleItem myEvent)
        {
            TemplateTypes myType = TemplateTypes.ScheduleAutoEmailReminder1;
            switch (myEvent.ReminderNum)
            {
                case 1:
                    myType = TemplateTypes.ScheduleAutoEmailReminder1;
                    break;
                case 2:
                    myType = TemplateTypes.ScheduleAutoEmailReminder2;
                    break;
                default:
                    myType = TemplateTypes.ScheduleAutoEmailReminder3;
                    break;
            }
            if (testing)
            {
                Console.WriteLine("Starting Email");
            }
            return myType;
        }
    }
}
