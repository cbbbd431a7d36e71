/*
 * Request body for creating a folder, which CriarPasta serializes with just the name.
 */
namespace Jalritor.Integracoes.PlugSign.Pasta.Model
{
    internal class Pasta 
    {
        public string name { get; set; }
    }
}
