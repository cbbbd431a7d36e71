/*
 * Holds one row of a notes listing: number, issuer, date, total, key, XML, issuer CNPJ, document
 * status and the last manifestation type. Every property is plainly settable except
 * UltimaManifestacaoDescricao, which is derived.
 */
using System;
using System.Web;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Nota.NotasDestinadas.Entidades
{
    public class MV_ConsultaNotasDestinadas
    {
        public Int32 Numero { get; set; }
        public string Emitente { get; set; }
        public DateTime DataEmissao { get; set; }
        public decimal ValorTotal { get; set; }
        public string IDNFe { get; set; }
        public TipoDeManifestacao UltimaManifestacao { get; set; }
        public string UltimaManifestacaoDescricao
        {
            get
            {
                // Recomputed on every read from UltimaManifestacao, so it has no setter and always
                // matches the current enum value.
                return EnumHelper.RetornaDescricaoDoEnumerado(UltimaManifestacao, true);
            }
        }

        public string XMLNFe { get; set; }
        public string EmitenteCNPJ { get; set; }
        public StatusDocumento StatusDocumento { get; set; }

        public MV_ConsultaNotasDestinadas()
        {
        }
    }
}
