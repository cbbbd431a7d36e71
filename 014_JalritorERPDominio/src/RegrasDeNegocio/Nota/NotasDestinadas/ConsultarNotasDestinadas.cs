/*
 * Builds a query of received invoices for one company and returns it unexecuted, so the caller can
 * enumerate or refine it. The base query keeps notes in the requested status with situation "N",
 * issued in the last 45 days, that have no matching non-own-emission note in TAB_Notas, newest
 * first. Each row carries the type of its latest manifestation. Optional filter text then narrows
 * the rows by exact access key, or by number, issuer, CNPJ or total.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Nota.NotasDestinadas.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System;
using System.Linq;
using System.Security.Policy;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Nota.NotasDestinadas
{
    public class ConsultarNotasDestinadas
    {
        DataBaseEntities _db;

        /// <summary>
        /// When no context is passed, the class creates its own DataBaseEntities instance.
        /// </summary>
        public ConsultarNotasDestinadas(DataBaseEntities db)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        public IQueryable<MV_ConsultaNotasDestinadas> Consultar(int codEmpresa, string filtro, StatusDocumento statusDocumento)
        {
            // The cutoff comes from the local clock and keeps the time of day, so the window moves
            // with every call rather than once per calendar day.
            var dataInicio = DateTime.Now.AddDays(-45);

            var query = _db.TAB_NotasDestinadas.
                Where(ntDest =>
                ntDest.CodEmpresas == codEmpresa &&
                (int)ntDest.StatusDocumento == (int)statusDocumento &&
                ntDest.Situacao.Equals("N") &&
                ntDest.DataEmissao >= dataInicio &&
                !_db.TAB_Notas.Any(x => x.NFeID.Equals(ntDest.NFeID) && x.CodEmpresas == codEmpresa && x.Situacao == "N" && x.EmissaoPropria == "N")
                ).OrderByDescending(ntDest => ntDest.DataEmissao).
                Select(ntDest => new MV_ConsultaNotasDestinadas
                {
                    Numero = ntDest.Numero,
                    Emitente = ntDest.Emitente,
                    EmitenteCNPJ = ntDest.EmitenteCNPJ,
                    DataEmissao = ntDest.DataEmissao,
                    ValorTotal = ntDest.ValorTotal,
                    IDNFe = ntDest.NFeID,
                    UltimaManifestacao = (TipoDeManifestacao?)_db.TAB_NotasManifestacaoDestinatario.
                        Where(mani => mani.NFeID.Equals(ntDest.NFeID)).
                        OrderByDescending(mani => mani.Data).Select(mani => mani.TipoManifestacao).FirstOrDefault() ?? TipoDeManifestacao.SemManifestacao,
                    XMLNFe = ntDest.XMLNFe ?? String.Empty,
                    StatusDocumento = ntDest.StatusDocumento
                });

                if (!String.IsNullOrEmpty(filtro))
                {                    
                    var valorTotal = ConversorHelper.Decimal(filtro);

                    // Text of exactly 44 digits is treated as an access key and matched exactly;
                    // any other text goes to the broad match below.
                    if (filtro.All(char.IsDigit) && filtro.Length == 44)
                        query = query.Where(ntDest => ntDest.IDNFe.Equals(filtro));
                    else
                        query = query.Where(ntDest => ntDest.Numero.ToString().Equals(filtro) || ntDest.Emitente.Contains(filtro) || ntDest.EmitenteCNPJ.Contains(filtro) || ntDest.ValorTotal > 0 && ntDest.ValorTotal == valorTotal);
                }

            return query;
        }
    }
}
