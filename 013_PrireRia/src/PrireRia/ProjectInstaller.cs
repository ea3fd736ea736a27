/*
 * Registers the service to run as LocalSystem with automatic start, and starts it right after
 * installation. Two paths try to start it: base.OnAfterInstall raises AfterInstall, whose handler
 * starts the service if it is stopped, and the override then checks the status again.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Configuration.Install;
using System.ServiceProcess;

namespace PrireRia
{
    [RunInstaller(true)]
    public class ProjectInstaller : Installer
    {
        private IContainer components;
        private ServiceProcessInstaller serviceProcessInstaller1;
        private ServiceInstaller serviceInstaller1;

        public ProjectInstaller()
        {
            InitializeComponent();

            this.AfterInstall += new InstallEventHandler(ProjectInstaller_AfterInstall);
        }

        void ProjectInstaller_AfterInstall(object sender, InstallEventArgs e)
        {
            // This literal must match DemandForceSync.SERVICENAME and
            // serviceInstaller1.ServiceName.
            using (ServiceController sc = new ServiceController("PelriNor DemandForce Data Service"))
            {
                if (sc.Status == ServiceControllerStatus.Stopped)
                    sc.Start();
            }
        }

        protected override void OnAfterInstall(IDictionary savedState)
        {
            base.OnAfterInstall(savedState);

            // A new controller reads the current status, so a service the event handler has
            // already started is left alone.
            using (var sc = new ServiceController(serviceInstaller1.ServiceName, Environment.MachineName))
            {
                if (sc.Status == ServiceControllerStatus.Stopped)
                    sc.Start();
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
                components.Dispose();

            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.components = new Container();
            this.serviceProcessInstaller1 = new ServiceProcessInstaller();
            this.serviceInstaller1 = new ServiceInstaller();

            this.serviceProcessInstaller1.Account = ServiceAccount.LocalSystem;
            this.serviceProcessInstaller1.Password = null;
            this.serviceProcessInstaller1.Username = null;

            this.serviceInstaller1.ServiceName = "PelriNor DemandForce Data Service";
            this.serviceInstaller1.Description = "Data Service used to push client information from Practice Management to DemandForce.";
            this.serviceInstaller1.StartType = ServiceStartMode.Automatic;

            this.Installers.AddRange(new Installer[] { this.serviceProcessInstaller1, this.serviceInstaller1 });
        }
    }
}
