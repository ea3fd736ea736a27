// PrireRia.Properties.Resources: the two assemblies Program's AssemblyResolve handler loads when they
// are not found beside the program, embedded from the referenced builds (PrireRia.csproj).
using System.IO;

namespace PrireRia.Properties
{
    internal static class Resources
    {
        internal static byte[] WPFToolkit
        {
            get { return Read("WPFToolkit.dll"); }
        }

        internal static byte[] Interop_D3COMSvr
        {
            get { return Read("Interop.D3COMSvr.dll"); }
        }

        private static byte[] Read(string name)
        {
            using (var stream = typeof(Resources).Assembly.GetManifestResourceStream("PrireRia.Properties.Resources." + name))
            using (var bytes = new MemoryStream())
            {
                stream.CopyTo(bytes);
                return bytes.ToArray();
            }
        }
    }
}
