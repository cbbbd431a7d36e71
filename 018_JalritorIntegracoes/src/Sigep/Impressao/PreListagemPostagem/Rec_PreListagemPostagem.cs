using System.IO;

namespace Jalritor.Integracoes.Sigep.Impressao.PreListagemPostagem
{
    /// <summary>
    /// The posting list's report definitions (the list and its parcels), built into the assembly.
    /// They are plain definitions, one text box per field.
    /// </summary>
    internal static class Rec_PreListagemPostagem
    {
        internal static byte[] PreListagemPostagem => Ler("PreListagemPostagem.rdlc");

        internal static byte[] PreListagemPostagemObjetos => Ler("PreListagemPostagemObjetos.rdlc");

        private static byte[] Ler(string nome)
        {
            using (var stream = typeof(Rec_PreListagemPostagem).Assembly.GetManifestResourceStream("Jalritor.Integracoes.Sigep.Impressao.PreListagemPostagem." + nome))
            using (var memoria = new MemoryStream())
            {
                stream.CopyTo(memoria);
                return memoria.ToArray();
            }
        }
    }
}
