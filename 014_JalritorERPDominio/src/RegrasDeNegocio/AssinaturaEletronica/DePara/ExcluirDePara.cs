/*
 * Deletes mappings either one at a time by key or all rows of one configuration and document type.
 * Each call saves immediately.
 */
using System.Collections.Generic;
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio;
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.AssinaturaEletronica.DePara
{
    
    public class ExcluirDePara
    {
        readonly DataBaseEntities _db;
        public ExcluirDePara(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        public void Excluir(int codAssinaturasEletronicasDePara)
        {
            // Find checks entities the context already tracks before querying the database.
            var deletar = _db.TAB_AssinaturasEletronicasDePara.Find(codAssinaturasEletronicasDePara);
            _db.TAB_AssinaturasEletronicasDePara.Remove(deletar);
            _db.SaveChanges();
        }

        public void ExcluirRange(int codAssinaturasEletronicasConfiguracoes, Enumerados.TipoDocumentoIntegrar tipoDocumentoIntegrar)
        {
            // ToList loads the matching rows so RemoveRange can mark them; when none match, no
            // save is made.
            var remover = _db.TAB_AssinaturasEletronicasDePara.Where(x => x.CodAssinaturasEletronicasConfiguracoes == codAssinaturasEletronicasConfiguracoes && x.TipoDocumentoIntegrar == tipoDocumentoIntegrar).ToList();

            if(remover.Any())
            {
                _db.TAB_AssinaturasEletronicasDePara.RemoveRange(remover);
                _db.SaveChanges();
            }
        }
    }
}
