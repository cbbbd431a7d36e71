/*
 * Validates a link between a PIS/COFINS rule and an NCM code and maps the entity to its table.
 * Validar records the operation kind and database context and runs the inherited validation. The
 * inclusion hook checks required fields and duplicates, while the update hook checks only required
 * fields. It then audits the NCM under the parent rule's code. The nested map class gives Entity
 * Framework the table name and Cod as the key.
 */
using System.Data.Entity.ModelConfiguration;
using System.Linq;
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util.UI;

// ReSharper disable once CheckNamespace
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_RegrasPisCofinsNCM : EntidadeRN, IEntidade
    {
        #region [ P R O P R I E D A D E S ]

        public int Cod { get; set; }

        public string NCM { get; set; }

        public int? CodRegrasPisCofins { get; set; }

        public virtual TAB_RegrasPisCofins TAB_RegrasPisCofins { get; set; }

        #endregion

        #region [ M E T O D O S ]
        #region [ V A L I D A Ç Õ E S ]
        public void Validar(Util.TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            Validar();

            new Auditoria(_db).Gravar(auditoriaAcao, string.Format("{0} O NCM [{1}]", auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou", NCM), "Regras PIS/COFINS", CodRegrasPisCofins.ToString());
        }

        protected override void ValidarAoIncluir()
        {
            ValidarCampos();
            ValidarRegistroDuplicado();
        }

        protected override void ValidarAoAtualizar()
        {
            ValidarCampos();
        }

        protected override void ValidarAoCancelar()
        {
        }

        protected override void ValidarAoExcluir()
        {
        }

        #endregion

        #region [ R E G R A S   D E   N E G Ó C I O ]

        private void ValidarCampos()
        {
            // A missing rule is reported only when Int() gives 0 for the key and no
            // TAB_RegrasPisCofins object is attached, so a link to an unsaved parent passes
            // through the navigation property.
            if (this.CodRegrasPisCofins.Int() == 0 && this.TAB_RegrasPisCofins == null)
                _inconformidades.Add(new RegraInvalida("Regras Pis/Cofins não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RegrasPisCofinsNCM>(x => x.CodRegrasPisCofins)));

            if (NCM == string.Empty)
                _inconformidades.Add(new RegraInvalida("NCM não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RegrasPisCofinsNCM>(x => x.NCM)));
        }

        private void ValidarRegistroDuplicado()
        {
            // No CEST is involved here. Any row with a different Cod, the same rule code and the
            // same NCM is a duplicate, whatever else differs.
            var qryRegrasIpiNCM = from reNCM in _db.TAB_RegrasPisCofinsNCM
                                  where reNCM.Cod != Cod &&
                                  reNCM.CodRegrasPisCofins == CodRegrasPisCofins &&
                                  reNCM.NCM == NCM
                                  select reNCM;

            if (qryRegrasIpiNCM.Count() > 0)
            {
                _inconformidades.Add(new RegraInvalida("NCM já foi vinculado com esta regra de Pis/Cofins.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RegrasPisCofinsNCM>(x => x.NCM)));
            }
        }
        #endregion
        #endregion

        #region [ R E G R A S   D E   V A L I D A Ç Ã O   E   M A P E A M E N T O ]

        /// <summary>
        /// This Entity Framework code-first configuration binds the entity to table
        /// TAB_RegrasPisCofinsNCM with Cod as the primary key.
        /// </summary>
        internal class TAB_RegrasPisCofinsNCMMap : EntityTypeConfiguration<TAB_RegrasPisCofinsNCM>
        {

            public TAB_RegrasPisCofinsNCMMap()
            {
                ToTable("TAB_RegrasPisCofinsNCM");
                HasKey(s => s.Cod);
            }
        }

        #endregion
    }
}
