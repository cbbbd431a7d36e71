/*
 * Validates a free-text negotiation note tied to an order before it is saved. Validar(tipo, db)
 * stores the validation type and the context first, because the insert override reads _db to find
 * the current user. Insert and update then check the order, user, text and date, adding one
 * RegraInvalida per failure. Cancel and delete add no checks.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System;
    using System.ComponentModel.DataAnnotations.Schema;
    using System.Data.Entity;
    using System.Transactions;
    using Jalritor.Util;
    using Evvavex.Util;
    using Jalritor.Util.UI;
    using Jalritor.ERP.Dominio.RegrasDeNegocio;
    using Evvavex.RegrasPromocoes;

    public class TAB_PedidosHistoricoNegociacao : EntidadeRN, IEntidade
    {
        public TAB_PedidosHistoricoNegociacao()
        {
        }

        public int Cod { get; set; }
        public string Texto { get; set; }
        public int CodPedidos { get; set; }
        public DateTime Data { get; set; }
        public int CodUsuarios { get; set; }

        public virtual TAB_Pedidos TAB_Pedidos { get; set; }
        public virtual TAB_Usuarios TAB_Usuarios { get; set; }

        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            // Must be set before Validar(), since ValidarAoIncluir reads _db.UsuarioAtivo.
            _db = db;
            Validar();
        }

        protected override void ValidarAoIncluir()
        {
            // On insert the author is always the context's active user, which replaces any value
            // the caller set. Updates keep whatever CodUsuarios already holds.
            CodUsuarios = _db.UsuarioAtivo.Cod;
            AjustarCampos();
            ValidarCampos();
        }

        protected override void ValidarAoAtualizar()
        {
            AjustarCampos();
            ValidarCampos();
        }

        protected override void ValidarAoCancelar()
        {
        }
        protected override void ValidarAoExcluir()
        {
        }
        private void AjustarCampos()
        {
        }

        private void ValidarCampos()
        {
            // An order linked only through the TAB_Pedidos navigation passes even while CodPedidos
            // is still 0.
            if (CodPedidos == 0 && this.TAB_Pedidos == null)
                _inconformidades.Add(new RegraInvalida("Não é possivel cadastrar uma negociação sem pedido.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_PedidosHistoricoNegociacao>(x => x.Texto)));

            if (CodUsuarios == 0)
                _inconformidades.Add(new RegraInvalida("Não é possivel cadastrar uma negociação sem usuário.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_PedidosHistoricoNegociacao>(x => x.Texto)));

            if (String.IsNullOrWhiteSpace(Texto))
                _inconformidades.Add(new RegraInvalida("Texto não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_PedidosHistoricoNegociacao>(x => x.Texto)));

            // Data is not filled in automatically, so a caller who leaves it at default(DateTime)
            // fails this check.
            if (Data == DateTime.MinValue)
                _inconformidades.Add(new RegraInvalida("Data não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_PedidosHistoricoNegociacao>(x => x.Data)));
        }
    }
}
