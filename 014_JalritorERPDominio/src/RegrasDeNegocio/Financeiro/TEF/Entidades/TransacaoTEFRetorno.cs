/*
 * Holds the reply of a TEF operation, deserialized from JSON, and can look up the matching card
 * brand in the database. Call asBuscaDb first to set the context, then BuscaBandeiraCartaoTEF,
 * which copies code and description from the first matching active brand.
 */
#region Using
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Linq;
#endregion
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TEF.Entidades
{
    public class TransacaoTEFRetorno
    {
        public string NSUCartao { get; set; }
        public string IDTransacaoCartao { get; set; }
        public string CodigoFinalizacaoTransacaoCartao { get; set; }
        public string Via_1 { get; set; }
        public string Via_2 { get; set; }
        public string RedeArquirente { get; set; }
        public int QuantidadeParcelas { get; set; }
        public string DataTransacao { get; set; }
        public string HoraTransacao { get; set; }
        public int TipoCartao { get; set; }
        public string CodigoBandeira { get; set; }
        public bool TEFConfirmado { get; set; }


        /// <summary>
        /// These fields are excluded from JSON, so the reply never fills them and they are set
        /// locally.
        /// </summary>
        [Newtonsoft.Json.JsonIgnore]
        public int CodBandeirasCartao { get; set; }
        [Newtonsoft.Json.JsonIgnore]
        public string DescricaoBandeiraCartao { get; set; }
        [Newtonsoft.Json.JsonIgnore]
        public string IdentificacaoTef { get; set; }
        /// <summary>
        /// Set only through asBuscaDb, and BuscaBandeiraCartaoTEF queries it directly, so asBuscaDb
        /// must run before the lookup.
        /// </summary>
        private DataBaseEntities _db;

        public TransacaoTEFRetorno()
        {
            // These defaults mean that no brand was found, and the lookup leaves them unchanged
            // when no row matches.
            CodBandeirasCartao = 0;
            DescricaoBandeiraCartao = string.Empty;
        }

        public TransacaoTEFRetorno asBuscaDb(DataBaseEntities db)
        {
            // A null argument creates a new context, and returning this lets
            // asBuscaDb(db).BuscaBandeiraCartaoTEF(...) chain.
            _db = db ?? new DataBaseEntities();

            return this;
        }

        public void BuscaBandeiraCartaoTEF(int codEmpresas)
        {
            // The pipes make Contains match a whole code in a pipe-delimited list: code 3 gives
            // "|3|", which matches "|1|3|" but not "|13|".
            string bandeira = "|" + CodigoBandeira + "|";

            // The left join keeps brands with no company link. Such brands and brands linked to
            // codEmpresas qualify, and so does a brand whose IdentificacaoTef is exactly "1".
            // Within equal IdentificacaoTef values, company-linked rows (0) sort before unlinked
            // ones (1), so FirstOrDefault prefers the company's own configuration.
            var query = from ban in _db.TAB_BandeirasCartao
                        from banEmp in _db.TAB_BandeirasCartaoEmpresas.Where(x => x.CodBandeirasCartao == ban.Cod).DefaultIfEmpty()
                        where ban.Ativo == 1
                             && ban.UtilizaTEF == true
                             && (banEmp == null || banEmp.CodEmpresas == codEmpresas)
                             && (ban.IdentificacaoTef.Contains(bandeira) || ban.IdentificacaoTef == "1")
                        orderby ban.IdentificacaoTef, banEmp == null ? 1 : 0
                        select new
                        {
                            Cod = ban.Cod,
                            Descricao = ban.Descricao,
                            IdentificacaoTef = ban.IdentificacaoTef
                        };

            var bandeiraCartao = query.FirstOrDefault();

            if(bandeiraCartao != null)
            {
                CodBandeirasCartao = bandeiraCartao.Cod;
                DescricaoBandeiraCartao = bandeiraCartao.Descricao;
            }
        }
    }
}
