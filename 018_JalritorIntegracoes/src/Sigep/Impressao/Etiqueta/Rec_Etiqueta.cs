using System.Drawing;
using System.IO;

namespace Jalritor.Integracoes.Sigep.Impressao.Etiqueta
{
    /// <summary>
    /// The label's report definition and the forwarding symbols of SEDEX, PAC and SEDEX Hoje,
    /// built into the assembly: a plain definition (one text box per field) and plain framed
    /// squares.
    /// </summary>
    internal static class Rec_Etiqueta
    {
        internal static byte[] Etiqueta => Ler("Etiqueta.rdlc");

        internal static Bitmap SEDEX => new Bitmap(new MemoryStream(Ler("SEDEX.png")));

        internal static Bitmap PAC => new Bitmap(new MemoryStream(Ler("PAC.png")));

        internal static Bitmap SEDEX_Hoje_10_12 => new Bitmap(new MemoryStream(Ler("SEDEX_Hoje_10_12.png")));

        private static byte[] Ler(string nome)
        {
            using (var stream = typeof(Rec_Etiqueta).Assembly.GetManifestResourceStream("Jalritor.Integracoes.Sigep.Impressao.Etiqueta." + nome))
            using (var memoria = new MemoryStream())
            {
                stream.CopyTo(memoria);
                return memoria.ToArray();
            }
        }
    }
}
