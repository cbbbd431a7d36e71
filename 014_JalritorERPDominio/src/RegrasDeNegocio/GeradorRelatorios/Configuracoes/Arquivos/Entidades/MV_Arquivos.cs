/*
 * Input model for saving a report file; GravarArquivos takes the description and bytes from
 * Arquivo and never reads Cod or Descricao.
 */
using Jalritor.Util.UI;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.Arquivos.Entidades
{
    public class MV_Arquivos
    {
        public int Cod { get; set; }

        public int CodGeradorRelatoriosVersoes { get; set; }

        public string Descricao { get; set; }

        public ArquivosHelper.Arquivo Arquivo { get; set; }
    }
}
