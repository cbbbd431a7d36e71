using Jalritor.Boleto;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Bancos.Entidades;
using System.Collections.Generic;
using System.Web.UI;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Pagamentos.Entidades
{
    /// <summary>
    /// Classe para envio de dados
    /// </summary>
    public class MV_RemessaPagamento
    {
        /// <summary>
        /// Starts with an empty title list and an empty bank, so callers can add titles and set
        /// bank fields without checking for null.
        /// </summary>
        public MV_RemessaPagamento()
        {
            Titulos = new List<MV_ConsultaTitulos>();
            Banco = new MV_Banco();
        }

        /// <summary>
        /// Obtem ou define o banco
        /// </summary>
        public MV_Banco Banco { get; set; }

        /// <summary>
        /// Obtem ou define os dados do título
        /// </summary>
        public List<MV_ConsultaTitulos> Titulos { get; set; }

        /// <summary>
        /// Obtem ou define a seqüencia do arquivo
        /// </summary>
        public int SequenciaArquivo { get; set; }

        /// <summary>
        /// Obtem ou define o painel que acabou de ser atualizado
        /// </summary>
        public UpdatePanel UpdatePanel { get; set; }

        /// <summary>
        /// Obtem ou define se irá gerar a remessa no novo formato por nota ou pelo anterior por conjunto de títulos
        /// </summary>
        public bool GerarRemessaNovoFormato { get; set; }

        /// <summary>
        /// Obtem ou define se deve gerar as remessas nas rotinas automáticas
        /// </summary>
        public bool RotinasAutomaticas { get; set; }
        /// <summary>
        /// Obtem ou define o tipo arquivo
        /// </summary>
        public TipoArquivo TipoArquivo { get; set; }
    }
}
