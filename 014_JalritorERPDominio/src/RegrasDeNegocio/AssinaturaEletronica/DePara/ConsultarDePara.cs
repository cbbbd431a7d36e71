/*
 * Builds a deferred query of tag-to-component mappings for one signature configuration and
 * document type, projected into MV_AssinaturaEletronicaDePara.
 */
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio.AssinaturaEletronica.DePara.Entidades;
using Jalritor.ERP.Dominio.Repositorio;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.AssinaturaEletronica.DePara
{
    
    public class ConsultarDePara
    {
        readonly DataBaseEntities _db;
        public ConsultarDePara(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }
        
        public IQueryable<MV_AssinaturaEletronicaDePara> Consultar(int codAssinaturasEletronicasConfiguracoes, Enumerados.TipoDocumentoIntegrar tipoDocumentoIntegrar)
        {
            var lista = _db.TAB_AssinaturasEletronicasDePara.AsQueryable();
            lista = lista.Where(x => x.CodAssinaturasEletronicasConfiguracoes == codAssinaturasEletronicasConfiguracoes && x.TipoDocumentoIntegrar == tipoDocumentoIntegrar);

            // The projection leaves CodAssinaturasEletronicasConfiguracoes at 0 in the results.
            // The query runs only when it is enumerated, so the context must still be usable at
            // that point.
            return lista.Select(d => new MV_AssinaturaEletronicaDePara
            {
                Cod = d.Cod,
                CodTemplatesComponentes = d.CodTemplatesMensagensComponentes,
                NomeComponenteTemplate = d.NomeComponente,
                ValorTag = d.ValorTag,
                TipoDocumentoIntegrar = d.TipoDocumentoIntegrar
            });
        }
    }
}
