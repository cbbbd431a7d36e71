// Members of TAB_ProdutosGrupos that the product importer (RegrasDeNegocio/ImportadorDados/Produtos)
// calls.
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ProdutosGrupos : EntidadeRN
    {
        /// <summary>
        /// Runs the validation of the given kind through the rule base (EntidadeRN), on the context
        /// AjustaNivel reads later.
        /// </summary>
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            Validar();
        }

        /// <summary>
        /// Sets Nivel, the group's path in the tree: the parent's path followed by the group's own
        /// code and a dot, so a group's subgroups are those whose path starts with its own (the sales
        /// reports match it by prefix). Runs after the group is saved, since its code is part of the
        /// path; the parent is read through the context given to Validar.
        /// </summary>
        public void AjustaNivel()
        {
            string nivelPai = CodGrupoPai == null ? null : _db.TAB_ProdutosGrupos.Where(g => g.Cod == CodGrupoPai).Select(g => g.Nivel).FirstOrDefault();
            Nivel = (nivelPai ?? string.Empty) + Cod + ".";
        }
    }
}
