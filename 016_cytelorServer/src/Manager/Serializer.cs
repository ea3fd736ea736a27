using System;
using System.IO;
using System.Text;
using System.Xml;
using System.Xml.Serialization;

namespace cytelor.Server.Manager
{
    public static class Serializer
    {
        public static void SaveXML(this object obj, string path, Type[] Types = null)
        {
            lock (IOLock)
            {
                using (var file = new FileStream(path, FileMode.Create))
                {
                    using (var output = GetXMLWriter(file))
                    {
                        XmlSerializer Serializer = null;
                        if (Types == null)
                            Serializer = new XmlSerializer(obj.GetType());
                        else
                            Serializer = new XmlSerializer(obj.GetType(), Types);

                        Serializer.Serialize(output, obj);
                    }
                }
            }
        }

        private static object IOLock = new object();
        public static T LoadXML<T>(string path, Type[] Types = null)
        {
            lock (IOLock)
            {
                using (var file = new FileStream(path, FileMode.Open))
                {
                    using (StreamReader input = new StreamReader(file))
                    {
                        XmlSerializer Serializer = null;
                        if (Types == null)
                            Serializer = new XmlSerializer(typeof(T));
                        else
                            Serializer = new XmlSerializer(typeof(T), Types);

                        return (T)Serializer.Deserialize(input);
                    }
                }
            }
        }

        private static XmlWriter GetXMLWriter(Stream output, bool StandAlone = true)
        {
            XmlWriterSettings settings = new XmlWriterSettings();
            settings.Encoding = new UTF8Encoding(false);
            settings.Indent = true;
            XmlWriter stringwriter = XmlWriter.Create(output, settings);
            stringwriter.WriteStartDocument(StandAlone);
            return stringwriter;
        }
    }
}
