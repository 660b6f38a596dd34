// Stand-in for WPFLocalizeExtension: the XAML namespace that 009's markup names
// (xmlns:lex="http://wpflocalizeextension.codeplex.com").
using System.Windows.Markup;

[assembly: XmlnsDefinition("http://wpflocalizeextension.codeplex.com", "WPFLocalizeExtension.Extensions")]
[assembly: XmlnsDefinition("http://wpflocalizeextension.codeplex.com", "WPFLocalizeExtension.Engine")]
