// The auto reminder service: creates AutoEngine and runs its loop on a
// thread of its own; stopping sets StopSignal and wakes the loop. Run as a service by mono-service
// (or the Windows service manager), or in a console with -console until Ctrl+C.
using System;
using System.ServiceProcess;
using System.Threading;
using AutoReminderEngine.Classes;

namespace AutoReminderEngine.Service
{
    public class ReminderService : ServiceBase
    {
        private readonly bool consoleOutput;
        private ManualResetEvent mre;
        private AutoEngine engine;
        private Thread worker;

        public ReminderService(bool consoleOutput = false)
        {
            ServiceName = "PelriNor AutoReminder";
            this.consoleOutput = consoleOutput;
        }

        public static void Main(string[] args)
        {
            if (args.Length > 0 && args[0] == "-console")
            {
                var service = new ReminderService(true);
                var stop = new ManualResetEvent(false);
                Console.CancelKeyPress += (sender, e) => { e.Cancel = true; stop.Set(); };
                service.OnStart(args);
                Console.WriteLine(service.ServiceName + " running; Ctrl+C stops.");
                stop.WaitOne();
                service.OnStop();
                return;
            }
            Run(new ReminderService());
        }

        protected override void OnStart(string[] args)
        {
            mre = new ManualResetEvent(false);
            engine = new AutoEngine(TimeSpan.FromMinutes(1), DateTime.Now, mre, consoleOutput) { MyLog = EventLog };
            worker = new Thread(engine.Start) { Name = "AutoEngine" };
            worker.Start();
        }

        protected override void OnStop()
        {
            engine.StopSignal = true;
            mre.Set();
            worker.Join();
        }
    }
}
