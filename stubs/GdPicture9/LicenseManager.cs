// Stand-in for LicenseManager of the GdPicture.NET 9 imaging SDK. This stand-in has no licence
// of its own: RegisterKEY checks no key, stores none and makes none.
namespace GdPicture9
{
    public class LicenseManager
    {
        public bool RegisterKEY(string key)
        {
            return true;
        }
    }
}
