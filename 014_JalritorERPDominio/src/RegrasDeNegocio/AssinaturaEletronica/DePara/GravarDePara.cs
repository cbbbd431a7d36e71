/*
 * Inserts a new mapping: the view model is mapped to the table entity and validated as Incluir
 * against the same context. Only then is it added and saved.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.AssinaturaEletronica.DePara.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.AssinaturaEletronica.DePara
{
    public class GravarDePara
    {
        DataBaseEntities _db;

        public GravarDePara(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        public void Gravar(MV_AssinaturaEletronicaDePara mvDePara)
        {
            var dePara = mvDePara.MapearEntidade();
            dePara.Validar(TipoDeValidacao.Incluir, _db);

            _db.TAB_AssinaturasEletronicasDePara.Add(dePara);
            _db.SaveChanges();
        }
    }
}
