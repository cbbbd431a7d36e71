/*
 * Listing row: the query fills Cod, Descricao and Arquivo, Icone is set afterwards, and
 * CodUsuarios stays zero.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.ArquivosBancosCaixa.Entidades
{
    public class MV_ArquivosBancosCaixaConsulta
    {
        public int Cod { get; set; }
        public int CodUsuarios { get; set; }
        public string Descricao { get; set; }
        public string Arquivo { get; set; }
        public string Icone { get; set; }
    }
}
