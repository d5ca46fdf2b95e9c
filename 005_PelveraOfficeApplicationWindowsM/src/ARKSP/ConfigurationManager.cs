using System;
using System.IO;
using System.Xml.Serialization;

namespace Pelvera.ARKSP.ProductConfiguration
{
    /// <summary>The product settings kept in ARKSP2007Configuration.xml.</summary>
    public class ReportWriter
    {
        /// <summary>The folder that holds the product's data folder.</summary>
        public string CommonAppDataPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData);
    }

    /// <summary>
    /// Reads and writes the product settings file,
    /// CommonApplicationData\Pelvera\ARKSP2007\ARKSP2007Configuration.xml.
    /// </summary>
    public static class ConfigurationManager
    {
        public static ReportWriter ProductConfig = new ReportWriter();

        public static string FilePath
        {
            get
            {
                return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData),
                    Path.Combine("Pelvera", Path.Combine("ARKSP2007", "ARKSP2007Configuration.xml")));
            }
        }

        /// <summary>Loads <see cref="ProductConfig"/> from the file; without a file it keeps its values.</summary>
        public static void Deserialize()
        {
            if (!File.Exists(FilePath))
                return;
            using (FileStream stream = File.OpenRead(FilePath))
                ProductConfig = (ReportWriter)new XmlSerializer(typeof(ReportWriter)).Deserialize(stream);
        }

        public static void Serialize()
        {
            Directory.CreateDirectory(Path.GetDirectoryName(FilePath));
            using (FileStream stream = File.Create(FilePath))
                new XmlSerializer(typeof(ReportWriter)).Serialize(stream, ProductConfig);
        }
    }
}
