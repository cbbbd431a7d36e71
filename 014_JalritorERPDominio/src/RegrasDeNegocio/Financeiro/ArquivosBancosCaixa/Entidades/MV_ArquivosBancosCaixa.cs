/*
 * Upload request: the optional codes copied onto every new record, and the files to save, one
 * record for each entry.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.ArquivosBancosCaixa.Entidades
{
    public class MV_ArquivosBancosCaixa
    {
        public int? CodFinanceiroBancosCaixa { get; set; }
        public int? CodUsuarios { get; set; }
        public List<ArquivosHelper.Arquivo> Arquivos { get; set; }
    }
}
