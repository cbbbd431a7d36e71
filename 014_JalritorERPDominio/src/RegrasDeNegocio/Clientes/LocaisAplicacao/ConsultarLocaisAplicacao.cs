/*
 * Reads a client's application locations as a sortable query and works out map coordinates for a
 * client or for one of its registrations. Consultar builds a deferred query that joins each
 * location to its optional registration and then adds ordering, so nothing runs until the caller
 * enumerates the result. RetornaCoordenadas looks up a registration's address together with its
 * city and passes it to the address query class. If that lookup finds nothing, it falls back to
 * the client's default address coordinates. Both methods use the one database context, which is
 * either supplied or created in the constructor.
 */
using static Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.Enumerados;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Clientes.LocaisAplicacao.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using System.Linq;
using System.Linq.Expressions;
using System.Web.UI.WebControls;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Clientes.LocaisAplicacao
{
    public class ConsultarLocaisAplicacao
    {
        /// <summary>
        /// Context shared by both methods and handed to the address query class in
        /// RetornaCoordenadas, so all lookups go through the same instance.
        /// </summary>
        DataBaseEntities _db;
        public ConsultarLocaisAplicacao(DataBaseEntities db = null)
        {
            // A context passed by the caller is reused; otherwise this instance creates its own.
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        public IQueryable<MV_LocaisAplicacao> Consultar(
                                                        int codClientes,
                                                        string ordem = "",
                                                        SortDirection direcaoOrdem = SortDirection.Descending
                                                        )
        {
            IQueryable<MV_LocaisAplicacao> result =
                 from cliLA in _db.TAB_ClientesLocaisAplicacao
                 from cliIns in _db.TAB_ClientesInscricoes.Where(x => x.Cod == cliLA.CodClientesInscricoes).DefaultIfEmpty()
                 where cliLA.CodClientes == codClientes
                 select new MV_LocaisAplicacao
                 {
                     Cod = cliLA.Cod,
                     CodClientes = cliLA.CodClientes,
                     CodClientesInscricoes = cliLA.CodClientesInscricoes,
                     Inscricao = cliIns != null ? cliIns.Inscricao : "",
                     Descricao = cliLA.Descricao,
                     Latitude = cliLA.Latitude,
                     Longitude = cliLA.Longitude,
                     TipoIntegracao = cliLA.TipoIntegracao,
                     CodigoIntegracao = cliLA.CodigoIntegracao,
                     DescricaoIntegracao = cliLA.DescricaoIntegracao == null ? cliLA.CodigoIntegracao.ToString() : cliLA.DescricaoIntegracao,
                     Ativo = cliLA.Ativo,
                 };

            // An empty or unrecognised column name falls to the default case. For example, ordem
            // "" with Ascending still gives the highest Cod first, because the default ignores
            // direcaoOrdem. In the named cases, any direction other than Ascending sorts
            // descending.
            switch (ordem)
            {
                case "Descricao":
                    result = direcaoOrdem == SortDirection.Ascending ? result.OrderBy(x => x.Descricao) : result.OrderByDescending(x => x.Descricao);
                    break;
                case "Inscricao":
                    result = direcaoOrdem == SortDirection.Ascending ? result.OrderBy(x => x.Inscricao) : result.OrderByDescending(x => x.Inscricao);
                    break;
                case "Latitude":
                    result = direcaoOrdem == SortDirection.Ascending ? result.OrderBy(x => x.Latitude) : result.OrderByDescending(x => x.Latitude);
                    break;
                case "Longitude":
                    result = direcaoOrdem == SortDirection.Ascending ? result.OrderBy(x => x.Longitude) : result.OrderByDescending(x => x.Longitude);
                    break;
                default:
                    result = result.OrderByDescending(x => x.Cod);
                    break;
            }

            return result;
        }

        public Endereco.Entidades.MV_Coordenadas RetornaCoordenadas(
            int codClientes,
            int codClientesInscricoes = 0
            )
        {
            Endereco.Entidades.MV_Endereco endereco = new Endereco.Entidades.MV_Endereco();
            Endereco.Entidades.MV_Coordenadas result = new Endereco.Entidades.MV_Coordenadas();
            Endereco.ConsultarEndereco _crtlEndereco = new Endereco.ConsultarEndereco(this._db);

            // A registration code of zero or less skips the registration lookup and goes straight
            // to the client's default address.
            if (codClientesInscricoes > 0)
            {
                // Inner join on city: a registration whose CodCidades has no matching city yields
                // no row, just like a missing registration.
                endereco = (from cliInsc in _db.TAB_ClientesInscricoes
                            join cid in _db.TAB_Cidades on cliInsc.CodCidades equals cid.Cod
                            where cliInsc.Cod == codClientesInscricoes
                            select new Endereco.Entidades.MV_Endereco()
                            {
                                Cidade = cid.Descricao,
                                Estado = cid.Estado,
                                CodCidadeIBGE = cid.CodCidadeIBGE ?? 0,
                                Bairro = cliInsc.Bairro,
                                Rua = cliInsc.Endereco,
                                Numero = cliInsc.EnderecoNumero,
                            }).FirstOrDefault();
                // Only a found registration address is geocoded. Otherwise the client's default
                // address supplies the coordinates.
                if (endereco != null)
                    result = _crtlEndereco.GeraCoordenadasEndereco(endereco);
                else
                {
                    endereco = _crtlEndereco.ConsultarEnderecoPadraoClienteCoordernadas(codClientes);
                    // Missing latitude or longitude becomes 0 through GetValueOrDefault rather
                    // than staying null.
                    result.Latitude = endereco.Latitude.GetValueOrDefault();
                    result.Longitude = endereco.Longitude.GetValueOrDefault();
                }
            }
            else
            {
                endereco = _crtlEndereco.ConsultarEnderecoPadraoClienteCoordernadas(codClientes);
                result.Latitude = endereco.Latitude.GetValueOrDefault();
                result.Longitude = endereco.Longitude.GetValueOrDefault();
            }

            return result;
        }
    }
}
