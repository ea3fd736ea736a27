/*
 * Entry point that hooks assembly resolution so two dependencies can load from embedded resources,
 * then passes the sync service to Helper.Run.
 */
using System;
using System.ServiceProcess;
using otCryptoProvider;
using System.Reflection;
using HexMaster;
using PrireRia.Properties;

namespace PrireRia
{
    static class Program
    {
        static void Main()
        {
            AppDomain.CurrentDomain.AssemblyResolve += CurrentDomain_AssemblyResolve;
                
			Helper.Run(new ServiceBase[] { new DemandForceSync() });
        }

        static Assembly CurrentDomain_AssemblyResolve(object sender, ResolveEventArgs args)
        {
            Assembly output = null;

            AssemblyName asmName = new AssemblyName(args.Name);
            // Compares the simple assembly name without regard to case and loads the raw resource
            // bytes. Any other name returns null, so normal resolution failure applies.
            if (asmName.Name.ToLower() == "wpftoolkit")
                output = Assembly.Load(Resources.WPFToolkit);
            else if (asmName.Name.ToLower() == "interop.d3comsvr")
                output = Assembly.Load(Resources.Interop_D3COMSvr);

            return output;
        }
    }
}
