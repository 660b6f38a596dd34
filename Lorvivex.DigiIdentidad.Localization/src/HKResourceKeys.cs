/// <summary>
/// Exposes seventeen localization keys as static read-only properties, each getter returning a
/// literal equal to its property name, such as Salir returning "Salir". The class has no state and
/// nothing to initialize, so any property can be read at any time, and it sits in the global
/// namespace, so callers need no using directive. A key becomes a full address only when a caller
/// formats it: HKLocalizeResources.GetString(HKResourceKeys.Salir) would ask for
/// "Lorvivex.DigiIdentidad.Localization:HKLocationSet:Salir", and the text must exist under exactly
/// that name.
/// </summary>
public static class HKResourceKeys
{
    public static string About1
    {
        get { return "About1"; }
    }

    public static string About2
    {
        get { return "About2"; }
    }

    public static string About3
    {
        get { return "About3"; }
    }

    public static string Buscar
    {
        get { return "Buscar"; }
    }

    public static string Acercade
    {
        get { return "Acercade"; }
    }

    public static string DocumentoNoEncontrado
    {
        get { return "DocumentoNoEncontrado"; }
    }

    public static string ObtenerDesdeControl
    {
        get { return "ObtenerDesdeControl"; }
    }

    public static string AtajoEnUso
    {
        get { return "AtajoEnUso"; }
    }

    public static string Salir
    {
        get { return "Salir"; }
    }

    public static string Aceptar
    {
        get { return "Aceptar"; }
    }

    public static string AtajoNoRegistrado
    {
        get { return "AtajoNoRegistrado"; }
    }

    public static string ConfigurarAtajos
    {
        get { return "ConfigurarAtajos"; }
    }

    public static string DescripcionCorta
    {
        get { return "DescripcionCorta"; }
    }

    public static string Abrirbusqueda
    {
        get { return "Abrirbusqueda"; }
    }

    public static string Configurar
    {
        get { return "Configurar"; }
    }

    public static string ObtenerDesdePortapapales
    {
        get { return "ObtenerDesdePortapapales"; }
    }

    public static string NumeroDocumento
    {
        get { return "NumeroDocumento"; }
    }
}
