/*
 * Holds one integration identifier attached to a client activity, keyed by activity code and
 * integration module, and validates it on insert and update. The public Validar stores the
 * validation type and database context, then hands control to the inherited Validar(). Insert and
 * update both run the same field checks and then a database query for duplicates. Each failure is
 * recorded as a RegraInvalida in the inherited _inconformidades list. Cancel and delete record
 * nothing.
 */
using AtualizacaoDataBase.Enumerados;
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;
using System;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations.Schema;
using System.Linq;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_ClientesAtividadesIntegracoes : EntidadeRN, IEntidade
    {
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            // _db must be set before Validar() runs, because ValidarRegistroDuplicado queries it.
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            Validar();
        }

        #region Métodos Overrides

        protected override void ValidarAoIncluir()
        {
            ValidarCampos();
            ValidarRegistroDuplicado();
        }

        protected override void ValidarAoAtualizar()
        {
            ValidarCampos();
            ValidarRegistroDuplicado();
        }

        protected override void ValidarAoCancelar()
        {

        }

        protected override void ValidarAoExcluir()
        {
        }

        #endregion

        #region Cod

        public int Cod { get; set; }

        #endregion Cod

        #region CodAtividades

        // ******************************
        // Cliente Atividade
        // ******************************
        public int CodAtividades { get; set; }

        #endregion CodAtividades

        #region Integracao

        // ******************************
        // Integração
        // ******************************
        public ModuloMenuEnum.ModuloMenu Integracao { get; set; }

        #endregion Integracao

        #region Identificador

        // ******************************
        // Identificador da Integração
        // ******************************
        public string Identificador { get; set; }

        #endregion Identificador

        #region TAB_ClientesAtividades

        public virtual TAB_ClientesAtividades TAB_ClientesAtividades { get; set; }

        #endregion TAB_ClientesAtividades

        #region Validações

        private void ValidarCampos()
        {
            // An integration enum whose integer value is 0 counts as not informed.
            if (ConversorHelper.Int(Integracao) == 0) _inconformidades.Add(new RegraInvalida($"Integração não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ClientesAtividadesIntegracoes>(x => x.Integracao)));
            if (Identificador == string.Empty) _inconformidades.Add(new RegraInvalida($"Identificador não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ClientesAtividadesIntegracoes>(x => x.Identificador)));
            // For RedBull the identifier must be all digits: "12345" passes and "12A45" is
            // flagged. An empty identifier passes this test, since Any finds no character, and is
            // left to the empty check above.
            if (Integracao == ModuloMenuEnum.ModuloMenu.RedBull && Identificador.Any(x => !char.IsDigit(x))) _inconformidades.Add(new RegraInvalida($"Identificador para a Integração RedBull deve conter apenas números.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ClientesAtividadesIntegracoes>(x => x.Identificador)));
        }

        private void ValidarRegistroDuplicado()
        {
            // Matches other rows (a different Cod) on the same activity with the same integration,
            // so re-saving a record never conflicts with itself. Example: activity 10 already
            // holds RedBull under Cod 3; saving Cod 7 for activity 10 with RedBull is flagged,
            // while updating Cod 3 is not.
            IQueryable<TAB_ClientesAtividadesIntegracoes> cai = _db.TAB_ClientesAtividadesIntegracoes.Where(x => x.Cod != Cod && x.CodAtividades == CodAtividades && x.Integracao == Integracao);
            List<TAB_ClientesAtividadesIntegracoes> lista = cai.ToList();
            if (cai.Count() > 0)
            {
                _inconformidades.Add(new RegraInvalida($"Integração já adicionada à atividade. Verifique.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ClientesAtividadesIntegracoes>(x => x.Integracao)));
            }
        }

        #endregion Validações

    }

}
