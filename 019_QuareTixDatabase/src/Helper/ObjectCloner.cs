using System;
using System.IO;
using System.Runtime.Serialization.Formatters.Binary;

namespace QuareTix.Database.Helper
{

    /// <summary>
    /// Class to perform an object clone.
    /// See http://www.codeproject.com/Articles/2579/Implementing-ICloneable-in-C 
    /// and http://stackoverflow.com/questions/5733148/implementing-icloneable-or-simply-write-a-copy-ctor
    /// </summary>
    public static class ObjectCloner
    {
        /// <summary>
        /// Deep copy an object.
        /// </summary>
        public static T Clone<T>(T source)
        {
            // This is checked before the null test, so a type that cannot be serialized throws
            // even when source is null.
            if (!typeof(T).IsSerializable)
            {
                throw new ArgumentException("The type must be serializable.", "source");
            }

            // Don't serialize a null object, simply return the default for that object
            if (object.ReferenceEquals(source, null))
            {
                return default(T);
            }

            // Initialize the formatter and stream.
            var formatter = new BinaryFormatter();

            var stream = new MemoryStream();
            using (stream)
            {
                formatter.Serialize(stream, source);
                // Rewinds the stream to the start, because Deserialize reads from the current
                // position, which is at the end after writing.
                stream.Seek(0, SeekOrigin.Begin);

                // The result is a new object graph with no references shared with source; any
                // fields marked NonSerialized come back with their default values.
                return (T)formatter.Deserialize(stream);
            }
        }
    }
}
