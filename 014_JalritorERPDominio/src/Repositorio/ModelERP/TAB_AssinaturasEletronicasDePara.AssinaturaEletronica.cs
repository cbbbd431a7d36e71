// Members of TAB_AssinaturasEletronicasDePara that the e-signature rules (RegrasDeNegocio/AssinaturaEletronica) read and write; the map leaves them to EF's conventions
// (a column of the same name).
using System;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_AssinaturasEletronicasDePara : EntidadeRN, IEntidade
    {
        public string NomeComponente { get; set; }
        public string ValorTag { get; set; }
        public RegrasDeNegocio.AssinaturaEletronica.Enumerados.TipoDocumentoIntegrar TipoDocumentoIntegrar { get; set; }

        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            Validar();
        }
    }
}
