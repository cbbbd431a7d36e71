/*
 * Holds only the validity date and situation of an LI. Unlike in `ComexProcessosProdutosLI`,
 * `DataValidade` here is not nullable.
 */
using System;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Comex.Processos.Entidades
{
    public class MV_ComexProcessosProdutosLI
    {
        public DateTime DataValidade { get; set; }
        public TipoSituacaoLicencaImportacao Situacao { get; set; }
    }
}
