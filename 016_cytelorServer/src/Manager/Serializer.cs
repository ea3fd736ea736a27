/*
 * Saves objects to XML files and loads them back with XmlSerializer; SaveXML is an extension
 * method on any object. Both methods hold one static lock for the whole file operation, so saves
 * and loads in this process run one at a time. When extra types are passed, serializers come from
 * a cache keyed by type names; otherwise a new XmlSerializer is built on every call. Output is
 * indented UTF-8 with a standalone declaration.
 */
using System;
using System.Collections.Generic;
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
                // FileMode.Create overwrites any existing file at path.
                using (var file = new FileStream(path, FileMode.Create))
                {
                    using (var output = GetXMLWriter(file))
                    {
                        XmlSerializer Serializer = null;
                        if (Types == null)
                            Serializer = new XmlSerializer(obj.GetType());
                        else
                            Serializer = GetSerializer(obj.GetType(), Types);

                        Serializer.Serialize(output, obj);
                    }
                }
            }
        }

        private static object IOLock = new object();
        private static Dictionary<string, XmlSerializer> SerializerCache = new Dictionary<string, XmlSerializer>();

        private static XmlSerializer GetSerializer(Type type, Type[] Types)
        {
            // Key example: type T with extras [A, null] yields T's name, then "|A's name", then a
            // bare "|", so null entries still count toward the key.
            var key = new StringBuilder(type.AssemblyQualifiedName);
            foreach (var t in Types)
                key.Append('|').Append(t == null ? "" : t.AssemblyQualifiedName);
            XmlSerializer s;
            // The cache is touched only under IOLock, because GetSerializer is called only from
            // inside the two locked methods.
            if (!SerializerCache.TryGetValue(key.ToString(), out s))
            {
                s = new XmlSerializer(type, Types);
                SerializerCache[key.ToString()] = s;
            }
            return s;
        }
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
                            Serializer = GetSerializer(typeof(T), Types);

                        return (T)Serializer.Deserialize(input);
                    }
                }
            }
        }

        private static XmlWriter GetXMLWriter(Stream output, bool StandAlone = true)
        {
            XmlWriterSettings settings = new XmlWriterSettings();
            // UTF8Encoding(false) writes no byte-order mark.
            settings.Encoding = new UTF8Encoding(false);
            settings.Indent = true;
            XmlWriter xmlWriter = XmlWriter.Create(output, settings);
            // WriteStartDocument(true) adds standalone="yes" to the XML declaration.
            xmlWriter.WriteStartDocument(StandAlone);
            return xmlWriter;
        }
    }
}
