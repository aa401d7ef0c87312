/*
 * Moves product data between the repository and a zip archive that holds one XML entry,
 * Components.xml. Export gathers products, either all user-defined ones or ones looked up by ID,
 * wraps them in a Components object and serializes them into memory with XmlSerializer. It then
 * stores the resulting text as the archive's entry. Import extracts that entry into memory and
 * deserializes it. For every user-defined product it then replaces any stored product with the
 * same ID. Failures surface as COMException with an ExceptionTypeEnum code, and the overloads that
 * take an NHibernateSessionFactory first build a ProductRepository<Product> on it.
 */
using System;
using System.Collections.Generic;
using System.Collections;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Xml;
using System.Xml.Serialization;
using Ionic.Zip;
using QuareTix.Database.Helper;
using QuareTix.Database.Interfaces;
using QuareTix.Database.Model.Common;
using QuareTix.Database.Repositories;
namespace QuareTix.Database.ImportExport
{
    public static class Marshaller
    {
        /// <summary>
        /// Export writes the entry under this name and import looks it up by the same exact name,
        /// so the two sides must agree.
        /// </summary>
        private const string COMPONENTS_FILE = "Components.xml";

        /// <summary>
        /// With overwrite false, an existing file is left alone and the method returns without
        /// exporting or reporting anything. With overwrite true, the file is deleted first. A
        /// missing file is exported in either case.
        /// </summary>
        public static void ExportUserdefiniedProducts(
            string filename, NHibernateSessionFactory sessionFactory, bool overwrite)
        {
            if( !overwrite && File.Exists( filename ) )
            {
                return;
            }
            if( overwrite && File.Exists( filename ) )
            {
                File.Delete( filename );
            }
            ExportUserdefiniedProducts( filename,
                new ProductRepository<Product> {SessionFactory = sessionFactory} );
        }

        /// <summary>
        /// IDs are resolved in the order given, so the exported list follows that sequence and a
        /// repeated ID is exported twice. Cast&lt;Product&gt; needs every ArrayList element to be a
        /// Product or null.
        /// </summary>
        public static void ExportProductsByIDs(
            string filename, IProductRepository repository, IEnumerable<Guid> componentIDs)
        {
            var productsList = new ArrayList();
            foreach( var componentID in componentIDs )
            {
                var product = repository.GetProductByID( componentID );
                repository.InitializeCollectionsOf( product );
                productsList.Add( product );
            }
            ExportProducts( filename,
                            productsList.Cast<Product>().ToList() );
        }

        public static void ExportUserdefiniedProducts(
            string filename, IProductRepository repository)
        {
            ExportProducts( filename, repository.GetUserdefinedProductsWithGroupingsAndAvailabilities() );
        }

        public static void ExportProducts(
            string filename, IList<Product> products)
        {
            // Kontrolle des Ziel-Ordners
            string directoryName = Path.GetDirectoryName( filename );
            // Path.GetDirectoryName of a bare name such as "out.zip" gives an empty string, and
            // Directory.Exists returns false for it. The target therefore needs a directory part
            // that already exists.
            if( !Directory.Exists( directoryName ) )
                throw new COMException( String.Format( "Directory not exists! Directory: \"{0}\"", directoryName ),
                                        (int) ExceptionTypeEnum.FileDirectoryNotExist );

            // Die Datei muß auf jeden Fall neu angelegt werden.
            if( File.Exists( filename ) )
                File.Delete( filename );
            // The XML is built entirely in memory and handed to the archive as a string. The
            // writer and the reader wrap the same stream, so the reader reads back what the writer
            // produced.
            using( var stream = new MemoryStream() )
            {
                using( var reader = new StreamReader( stream ) )
                {
                    using( var writer = new XmlTextWriter( stream, System.Text.Encoding.UTF8 ) )
                    {
                        writer.Indentation = 2;
                        writer.Formatting = Formatting.Indented;
                        SerializeProducts( products, writer );
                        // Flush moves the writer's buffered output into the stream, and the rewind
                        // lets ReadToEnd start at the first byte. Without either step the entry
                        // would be empty or cut short.
                        writer.Flush();
                        stream.Position = 0;
                        // The file was deleted above, so this archive starts empty and Save writes
                        // it out holding only the Components.xml entry.
                        using( ZipFile zip = new ZipFile( filename ) )
                        {
                            zip.AddEntry( COMPONENTS_FILE, reader.ReadToEnd(), System.Text.Encoding.UTF8 );
                            zip.Save();
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Writes the list under a Components root to the writer the caller supplies, but neither
        /// flushes nor closes that writer.
        /// </summary>
        public static void SerializeProducts(IList<Product> products, XmlWriter writer)
        {
            Components components = new Components {Products = products};
            var xmlser = new XmlSerializer( components.GetType() );
            xmlser.Serialize( writer, components );
        }

        /// <summary>
        /// The zip is disposed before deserializing because the entry has already been copied into
        /// memory, and DeserializeProducts rewinds the stream itself. Everything inside the try
        /// becomes one COMException with code FileFormat, carrying the file name, the original
        /// exception type and its message. That includes a missing entry, malformed XML and
        /// repository errors while inserting.
        /// </summary>
        public static void ImportUserdefiniedProducts(
            string filename, IProductRepository repository)
        {
            try
            {
                using( var stream = new MemoryStream() )
                {
                    using( ZipFile zip = new ZipFile( filename ) )
                    {
                        zip[ COMPONENTS_FILE ].Extract( stream );
                    }
                    ImportUserdefiniedProducts( DeserializeProducts( stream ), repository );
                }
            }
            catch( Exception e )
            {
                throw new COMException( String.Format( "Deserialization error! File: \"{0}\", Error: {1}", filename,
                                                       String.Format( "{0}: {1}", e.GetType().FullName, e.Message ) ),
                                        (int) ExceptionTypeEnum.FileFormat );
            }
        }

        /// <summary>
        /// Only products flagged Userdefined are taken, one at a time in list order. A stored
        /// product with the same ID is deleted before the imported one is inserted. An ID that is
        /// not yet stored is simply inserted.
        /// </summary>
        public static void ImportUserdefiniedProducts(
            IList<Product> products, IProductRepository repository)
        {
            foreach( var product in
                products.Where( p => p.Userdefined ).Select( p => p ) )
            {
                Product handle = repository.GetProductByID( product.ID );
                if( handle != null )
                {
                    repository.DeleteProduct( handle );
                }
                repository.InsertProduct( product );
            }
        }

        /// <summary>
        /// Rewinds to the start before reading, so a stream that was just written can be passed in
        /// as it is. The StreamReader is not disposed, which leaves the caller's stream open.
        /// </summary>
        public static IList<Product> DeserializeProducts(Stream stream)
        {
            var xmlser = new XmlSerializer( typeof( Components ) );
            stream.Position = 0;
            Components components = (Components) xmlser.Deserialize( new StreamReader( stream ) );
            return components.Products;
        }

        /// <summary>
        /// A missing file gets code FileNotExist. Any later failure, including the COMException
        /// already raised by the inner import, is wrapped again with code FileFormatOfComponent.
        /// Only the inner message is kept, so the file name appears twice in the final text.
        /// </summary>
        public static void ImportUserData(
            String filename, NHibernateSessionFactory sessionFactory)
        {
            if( !File.Exists( filename ) )
                throw new COMException( String.Format( "File not exists! File: \"{0}\"", filename ),
                                        (int) ExceptionTypeEnum.FileNotExist );
            try
            {
                ImportUserdefiniedProducts( filename,
                                            new ProductRepository<Product>
                                                {SessionFactory = sessionFactory} );
            }
            catch( Exception e )
            {
                throw new COMException( String.Format( "Component import failed! File: \"{0}\", Error: {1}", filename, e.Message ),
                                        (int) ExceptionTypeEnum.FileFormatOfComponent );
            }
        }
    }
}
