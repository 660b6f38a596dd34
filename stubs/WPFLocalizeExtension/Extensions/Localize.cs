// Stand-in for WPFLocalizeExtension's element form <Localize Key="..."/> (009's
// ntnOpcionesCarpetas.xaml): the same lookup as LocExtension.
namespace WPFLocalizeExtension.Extensions
{
    public class Localize : LocExtension
    {
    }
}
