using System.Collections.Generic;
using System.Linq;
using System.Web.UI;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TEF.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TEF.Operacoes;
using Jalritor.ERP.Dominio.Repositorio;
using static Jalritor.TEF.Enumerados;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TEF
{
    /// <summary>
    /// The card terminal (TEF) flow shared by invoices (TEFNota), receipts (TEFRecibo) and advances
    /// (TEFAdiantamento): it builds the TEF settings of the session user's web communication
    /// manager and the company's CNPJ, and runs the terminal operations with them.
    /// </summary>
    public class TEF
    {
        private readonly TransacaoTEFParametrosControle _parametros;

        public TEF(int codEmpresas, DataBaseEntities db)
        {
            db = db ?? new DataBaseEntities();
            int codUsuarios = db.SessionUser?.Cod ?? 0;

            var gerenciador = db.TAB_Usuarios.Where(u => u.Cod == codUsuarios)
                .Select(u => u.TAB_GerenciadoresComunicacaoWeb)
                .FirstOrDefault();
            var cnpjEmpresa = db.TAB_Empresas.Where(e => e.Cod == codEmpresas).Select(e => e.CNPJ).FirstOrDefault();

            _parametros = new TransacaoTEFParametrosControle(gerenciador?.Token, gerenciador?.DiretorioTEF, (TipoTEF)(gerenciador?.TipoTEF ?? 0),
                gerenciador?.InformacoesSubAdquirenciaTEF, cnpjEmpresa, gerenciador?.NomeImpressoraCupom)
            {
                CodEmpresa = codEmpresas,
                codUsuarios = codUsuarios
            };
        }

        /// <summary>
        /// A sale on the terminal, confirmed by it; blocks until it answers.
        /// </summary>
        protected TransacaoTEFRetorno Transacionar(decimal valor, string numeroDocumento, int numeroParcelasCondicaoPagamento)
        {
            return new Transacao(_parametros).Vender(valor, numeroDocumento, numeroParcelasCondicaoPagamento);
        }

        protected void ConfirmarTransacao(List<TransacaoFormasPagamento> formasPagamentos)
        {
            new Confirmacao(_parametros).Confirmar(formasPagamentos);
        }

        protected string CancelarTransacao(TransacaoFormasPagamento formaPagamento, UpdatePanel upp, bool vendaFinalizada)
        {
            return new Cancelamento(_parametros).Cancelar(formaPagamento, upp, vendaFinalizada);
        }

        protected void ImprimirComprovante(List<string> comprovantesTEF, UpdatePanel upp)
        {
            new Impressao(_parametros, null).ImprimirComprovante(comprovantesTEF, upp);
        }

        /// <summary>
        /// The terminal's administrative operations (its own menu); any receipt is printed.
        /// </summary>
        public string TransacaoAdministrativa(UpdatePanel upp, bool mostrarMensagemOperador = true)
        {
            return new TransacaoAdministrativa(_parametros).Enviar(upp, mostrarMensagemOperador);
        }
    }
}
