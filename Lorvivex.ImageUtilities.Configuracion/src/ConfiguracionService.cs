using System;
using System.IO;
using System.Xml.Serialization;

namespace Lorvivex.ImageUtilities.Configuracion
{
    /// <summary>
    /// Reads the image utilities settings (a Config written as XML by XmlSerializer) from Path,
    /// by default Lorvivex\Lorvivex.ImageUtilities\Configuracion.xml under the user's application
    /// data folder. Callers check that the file exists before calling Cargar.
    /// </summary>
    public class ConfiguracionService
    {
        public ConfiguracionService()
        {
            Path = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData),
                                          "Lorvivex", "Lorvivex.ImageUtilities", "Configuracion.xml");
        }

        public string Path { get; set; }

        public Config Cargar()
        {
            var serializer = new XmlSerializer(typeof(Config));
            using (var stream = File.OpenRead(Path))
            {
                return (Config)serializer.Deserialize(stream);
            }
        }
    }
}
