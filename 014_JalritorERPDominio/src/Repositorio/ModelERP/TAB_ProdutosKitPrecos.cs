/*
 * Validates one price row of a product kit before it is written. Validar stores the validation
 * kind and data context, then runs the base validation, whose insert and update hooks both call
 * ValidarCampos. That check reads the kit's other price rows from _db. It adds a RegraInvalida
 * when the same price type is already used, or when the kit already has five rows of other types.
 * Problems are collected in _inconformidades rather than thrown here.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using Evvavex.Util;
    using Jalritor.ERP.Dominio.RegrasDeNegocio;
    using Jalritor.Util;
    using Jalritor.Util.UI;
    using System;
    using System.Collections.Generic;
    using System.ComponentModel.DataAnnotations.Schema;
    using System.Data.Entity;
    using System.Linq;
    using System.Web;

    public class TAB_ProdutosKitPrecos : EntidadeRN, IEntidade
    {
        #region [ PUBLIC ]

        public TAB_ProdutosKitPrecos()
        {
        }

        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }

        public int CodProdutosKit { get; set; }

        public int CodProdutosPrecosTipos { get; set; }

        public decimal Preco { get; set; }

        public virtual TAB_ProdutosKit TAB_ProdutosKit { get; set; }

        public virtual TAB_ProdutosPrecosTipos TAB_ProdutosPrecosTipos { get; set; }

        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            // Both fields must be set before Validar(), because ValidarCampos queries _db.
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            Validar();
        }

        #endregion [ PUBLIC ]

        #region [ PROTECTED ]

        protected override void ValidarAoIncluir()
        {
            AjustaCampos();
            ValidarCampos();
        }

        protected override void ValidarAoAtualizar()
        {
            AjustaCampos();
            ValidarCampos();
        }

        protected override void ValidarAoCancelar()
        {
        }

        protected override void ValidarAoExcluir()
        {
        }

        #endregion [ PROTECTED ]

        #region [ PRIVATE ]

        private void AjustaCampos()
        {
        }

        private void ValidarCampos()
        {
            // Loads the kit's rows once and leaves out this row by Cod, so an update does not
            // collide with its own stored price.
            List<TAB_ProdutosKitPrecos> lstPrecosProduto = _db.TAB_ProdutosKitPrecos.Where(kp => kp.CodProdutosKit == this.CodProdutosKit && kp.Cod != this.Cod).ToList();

            Int32 qtdPrecosCodigoTipo = lstPrecosProduto.Where(kp => kp.CodProdutosPrecosTipos == this.CodProdutosPrecosTipos).Select(kp => kp.Cod).Count();
            if (qtdPrecosCodigoTipo > 0)
                _inconformidades.Add(new RegraInvalida("Tabela de preço já cadastrada para esse produto.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ProdutosKitPrecos>(x => x.CodProdutosPrecosTipos)));

            // Counts the remaining rows whose type differs. With five such rows, 5 >= 5 refuses a
            // sixth table, while four other rows let this one become the fifth.
            Int32 qtdPrecoTipos = lstPrecosProduto.Where(kp => kp.CodProdutosPrecosTipos != this.CodProdutosPrecosTipos).Select(kp => kp.Cod).Distinct().Count();

            if (qtdPrecoTipos >= 5)
                _inconformidades.Add(new RegraInvalida("É possível informar somente 5 tabelas de preço para cada Kit.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ProdutosKitPrecos>(x => x.CodProdutosPrecosTipos)));
        }

        #endregion [ PRIVATE ]
    }
}
