using System;
using System.IO;
using System.Xml.Serialization;

namespace LorleDor
{
    /// <summary>
    /// Saves an object to, and loads it from, an XML file.
    /// </summary>
    internal static class ObjectXMLSerializer<T> where T : class
    {
        public static T Load(string path)
        {
            return Load(path, new Type[0]);
        }

        public static T Load(string path, Type[] extraTypes)
        {
            XmlSerializer serializer = new XmlSerializer(typeof(T), extraTypes);
            using (StreamReader reader = new StreamReader(path))
                return (T)serializer.Deserialize(reader);
        }

        public static void Save(T serializableObject, string path)
        {
            Save(serializableObject, path, new Type[0]);
        }

        public static void Save(T serializableObject, string path, Type[] extraTypes)
        {
            XmlSerializer serializer = new XmlSerializer(typeof(T), extraTypes);
            using (StreamWriter writer = new StreamWriter(path))
                serializer.Serialize(writer, serializableObject);
        }
    }
}

// Named by the using lines of Schedule/MonthlyDateRecurrence.cs and MonthlyDayRecurrence.cs;
// nothing they use stands in it.
namespace LorleDor.Utilities { }
