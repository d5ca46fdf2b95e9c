/*
 * Writes an object of type T as UTF-8 XML, replacing the file's earlier content, and reads it
 * back. One XmlSerializer per type T is built when that type is first used.
 */
using System.IO;
using System.Text;
using System.Xml.Serialization;

namespace Pelvera.Office.Application.Schedule
{
    /// <summary>Writes an object to an XML file and reads it back.</summary>
    public static class XmlSerializationManager<T>
    {
        private static readonly XmlSerializer serializer = new XmlSerializer(typeof(T));

        public static void Serialize(T value, string path)
        {
            using (StreamWriter writer = new StreamWriter(path, false, Encoding.UTF8))
                serializer.Serialize(writer, value);
        }

        public static T Deserialize(string path)
        {
            using (FileStream stream = File.OpenRead(path))
                return (T)serializer.Deserialize(stream);
        }
    }
}
