// Members of TAB_GraosMedidorUmidade that the grain moisture meter rules
// (RegrasDeNegocio/Graos/MedidorUmidade) read and write; the map leaves the column to EF's
// conventions.
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using System.Linq;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_GraosMedidorUmidade : EntidadeRN
    {
        /// <summary>
        /// Required: ValidarCampos rejects null, empty or whitespace-only text, so "  " fails on
        /// both insert and update.
        /// </summary>
        public string Descricao { get; set; }

        /// <summary>
        /// Stores the operation and context first, so the hooks that Validar() runs see them;
        /// ValidarAoExcluir reads the database through _db.
        /// </summary>
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            Validar();
        }

        /// <summary>
        /// Insert and update apply the same field check; only deletion adds the link check.
        /// </summary>
        protected override void ValidarAoIncluir()
        {
            ValidarCampos();
        }

        protected override void ValidarAoAtualizar()
        {
            ValidarCampos();
        }

        /// <summary>
        /// Each Any() is a database query, so rows added to the context but not yet saved are not
        /// counted; one match in either table is enough to block.
        /// </summary>
        protected override void ValidarAoExcluir()
        {
            // The map keeps percentage rows and scale readings without cascade.
            if (_db.TAB_GraosMedidorUmidadePercentuais.AsNoTracking().Any(x => x.CodGraosMedidorUmidade == Cod)
                || _db.TAB_GraosBalanca.AsNoTracking().Any(x => x.CodGraosMedidorUmidade == Cod))
                _inconformidades.Add(new RegraInvalida("Não é possível excluir, pois existem percentuais/pesagens vinculados a este medidor de umidade.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_GraosMedidorUmidade>(x => x.Cod)));
        }

        private void ValidarCampos()
        {
            if (string.IsNullOrWhiteSpace(Descricao)) _inconformidades.Add(new RegraInvalida("Descrição não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_GraosMedidorUmidade>(x => x.Descricao)));
        }
    }
}
