/*
 * Groups the uploaded files that GravarNotasArquivos stores for one optional invoice key, with the
 * origin that decides whether that invoice must exist.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Nota.NotasArquivos.Entidades
{
    public class MV_NotasArquivos
    {
        public int? CodNotas { get; set; }
        public List<ArquivosHelper.Arquivo> Arquivos { get; set; }
        public OrigemArquivosNotas Origem { get; set; }
    }
}
