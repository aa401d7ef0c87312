/*
 * Exposes product import and export to COM clients. Each method checks its loosely typed COM
 * arguments, casts them to the expected types and hands them to Marshaller, with the repository
 * unwrapped through IProductRepositoryCOM.GetRepository.
 */
using System;
using System.Linq;
using System.IO;
using QuareTix.Database.ImportExport;
using System.Runtime.InteropServices;

namespace QuareTix.Database
{
    [ComVisible(true)]
    public class MarshallerCOM: Interfaces.IParameterlessConstructor<MarshallerCOM>
    {
        public void ImportUserdefiniedProducts(string filename, object repositoryObject)
        {
            // The checks run before any cast, so a wrong argument fails with a described exception
            // instead of an InvalidCastException.
            CheckFileExists(filename);
            CheckRepositoryObject(repositoryObject);

            Marshaller.ImportUserdefiniedProducts(filename, ((IProductRepositoryCOM) repositoryObject).GetRepository());
        }

        public void ExportProductsByIDs(string filename, object repositoryObject, object componentIDs)
        {
            CheckRepositoryObject(repositoryObject);
            CheckObjectArray(componentIDs);
            // Each element is turned into text with ToString and parsed as a Guid. Select is lazy,
            // so a malformed ID raises FormatException only when Marshaller enumerates the
            // sequence.
            Marshaller.ExportProductsByIDs(filename, 
                                           ((IProductRepositoryCOM) repositoryObject).GetRepository(), 
                                           ((object[])componentIDs).ToArray().Select(id => new Guid(id.ToString())));
        }

        private static void CheckRepositoryObject(object repositoryObject)
        {
            if (!(repositoryObject is IProductRepositoryCOM))
            {
                throw new ArgumentException(string.Format("Datatype is not {0}", typeof(IProductRepositoryCOM).FullName));
            }
        }

        private static void CheckObjectArray(object objectArray)
        {
            if (!(objectArray is object[]))
            {
                throw new ArgumentException(string.Format("Datatype is not {0}", typeof(object[]).FullName));
            }
        }

        private static void CheckFileExists(string filename)
        {
            if (!File.Exists(filename))
            {
                // A COMException's error code becomes the HRESULT a COM caller sees, so a missing
                // file reaches the client as a failed call carrying 517.
                throw new System.Runtime.InteropServices.COMException(string.Format("File not exists! File: \"{0}\"", filename), 517);
            }
        }
    }
}
