using System.IO;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.Arquivos
{
    /// <summary>
    /// The report generator's example layout (RL_RelatorioPersonalizadoPadrao.rdlc, embedded in
    /// the assembly), which the configuration screen offers as a starting point for a report file.
    /// </summary>
    internal static class Rec_RelatorioPersonalizadoPadrao
    {
        internal static byte[] RL_RelatorioPersonalizadoPadrao
        {
            get
            {
                var assembly = typeof(Rec_RelatorioPersonalizadoPadrao).Assembly;
                using (var recurso = assembly.GetManifestResourceStream(typeof(Rec_RelatorioPersonalizadoPadrao).Namespace + ".RL_RelatorioPersonalizadoPadrao.rdlc"))
                using (var bytes = new MemoryStream())
                {
                    recurso.CopyTo(bytes);
                    return bytes.ToArray();
                }
            }
        }
    }
}
