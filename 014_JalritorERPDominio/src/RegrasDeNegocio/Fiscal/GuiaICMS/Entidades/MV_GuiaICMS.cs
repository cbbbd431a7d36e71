/*
 * Read model for a guide listing row: company, state, type, date, adjustment code and value,
 * collection document number, adjustment type and a list of integer document codes.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.GuiaICMS.Entidades
{
    public class MV_GuiaICMS
    {
        public int Cod { get; set; }

        public int? CodEmpresas { get; set; }

        public string Estado { get; set; }

        public Jalritor.Integracoes.GuiaRecolhimento.Enumerados.TipoICMS? Tipo { get; set; }

        /// <summary>
        /// Computed on every read from Tipo, so it always matches the current Tipo and is never
        /// stored.
        /// </summary>
        public string DescricaoTipoICMS { get { return Evvavex.Util.EnumHelper.RetornaDescricaoDoEnumerado(Tipo, true); } }

        public DateTime? Data { get; set; }

        public string CodigoAjuste { get; set; }

        public decimal? ValorAjuste { get; set; }

        public string NumeroDocumentoArrecadacao { get; set; }

        public TipoAjusteApuracao TipoAjuste { get; set; }

        public List<int> Documentos { get; set; }
    }
}
