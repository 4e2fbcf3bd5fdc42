// Stand-in helper of the 1.x-style CSLA framework: deep copy of a serializable object graph.
using System;
using System.IO;
using System.Runtime.Serialization.Formatters.Binary;

namespace CSLA
{
    public static class ObjectCloner
    {
        public static object Clone(object obj)
        {
            using (MemoryStream buffer = new MemoryStream())
            {
                BinaryFormatter formatter = new BinaryFormatter();
                formatter.Serialize(buffer, obj);
                buffer.Position = 0;
                return formatter.Deserialize(buffer);
            }
        }
    }
}
