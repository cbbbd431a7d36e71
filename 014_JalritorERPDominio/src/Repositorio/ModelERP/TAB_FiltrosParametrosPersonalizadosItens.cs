/*
 * Validates one manual item (a value and its description) of a custom list filter or parameter.
 * The public Validar overload stores the validation kind and the data context, then runs the base
 * validation. On insert and update, a zero parent id is turned into null. Descricao is required,
 * with at most 50 characters, and Valor is limited to 200. Valor and Descricao must each be unique
 * among the items of the same parent. Cancel and delete add no checks.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using System;
using System.Linq;
using System.Web;
using Jalritor.Util.UI;
using Jalritor.Util;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_FiltrosParametrosPersonalizadosItens : EntidadeRN, IEntidade
    {
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            Validar();
        }

        protected override void ValidarAoIncluir()
        {
            AjustaCampos();
            ValidarCampos();
            ValidarRegistroDuplicado();
        }

        protected override void ValidarAoAtualizar()
        {
            AjustaCampos();
            ValidarCampos();
            ValidarRegistroDuplicado();
        }

        protected override void ValidarAoCancelar()
        {
        }

        protected override void ValidarAoExcluir()
        {
        }

        #region metodos-privados

        private void AjustaCampos()
        {
            // A zero parent id from input becomes null, meaning no parent link.
            if (CodFiltrosParametrosPersonalizados.Int() == 0)
                CodFiltrosParametrosPersonalizados = null;
        }

        private void ValidarCampos()
        {
            // Valor may be empty; only its length is limited.
            if (Valor != null && Valor.Length > 200)
                _inconformidades.Add(new RegraInvalida("Valor não deve conter mais que 200 caracteres.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FiltrosParametrosPersonalizadosItens>(x => x.Valor)));

            if (string.IsNullOrEmpty(Descricao) || string.IsNullOrWhiteSpace(Descricao))
                _inconformidades.Add(new RegraInvalida("Descrição não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FiltrosParametrosPersonalizadosItens>(x => x.Descricao)));

            if (Descricao != null && Descricao.Length > 50)
                _inconformidades.Add(new RegraInvalida("Descrição não deve conter mais que 50 caracteres.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FiltrosParametrosPersonalizadosItens>(x => x.Descricao)));
        }

        private void ValidarRegistroDuplicado()
        {
            // Any other item under the same parent that shares either Valor or Descricao counts,
            // and the item itself is left out by Cod.
            var busca = _db.TAB_FiltrosParametrosPersonalizadosItens.Where(c => (c.Valor.Equals(Valor) || c.Descricao.Equals(Descricao)) && c.CodFiltrosParametrosPersonalizados == CodFiltrosParametrosPersonalizados && c.Cod != Cod);

            if (busca.Count() > 0)
            {
                _inconformidades.Add(new RegraInvalida("Item já cadastrado com este valor ou descrição.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FiltrosParametrosPersonalizadosItens>(x => x.Valor)));
                // This message-less entry only marks the Descricao field as well as Valor.
                _inconformidades.Add(new RegraInvalida(string.Empty, ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FiltrosParametrosPersonalizadosItens>(x => x.Descricao)));
            }
        }

        #endregion

        #region propriedades

        public int Cod { get; set; }
        public int? CodFiltrosParametrosPersonalizados { get; set; }
        public string Descricao { get; set; }
        public string Valor { get; set; }

        public virtual TAB_FiltrosParametrosPersonalizados TAB_FiltrosParametrosPersonalizados { get; set; }

        #endregion
    }
}
