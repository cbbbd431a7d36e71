/*
 * Creates or updates stored message contacts found by phone number. Gravar looks the number up and
 * either edits the match or adds a new row, saving only when asked. Novo adds a row and saves it
 * without any lookup. Both copy the model through MontaEntidade, which sets the origin, the code
 * or codes that origin links to, and a description read from the linked record.
 */
using System.Data.Entity;
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.ProvedoresContatos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.ProvedoresContatos
{
    public class GravarProvedoresContatos
    {
        private readonly DataBaseEntities _db;

        public GravarProvedoresContatos(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        public TAB_ProvedoresContatos Gravar(MV_ProvedoresContatos mvProvedoresContatos, bool persisteEntidade)
        {
            var contato = new PesquisarContato(_db).Pesquisar(mvProvedoresContatos.Numero);
            // A match by number means an edit, so the origin is left alone unless AtualizarOrigem
            // is set.
            var tipoValidacao = TipoDeValidacao.EditarEntidade;
            if (contato == null)
            {
                tipoValidacao = TipoDeValidacao.NovaEntidade;
                contato = new TAB_ProvedoresContatos();
            }

            MontaEntidade(mvProvedoresContatos, contato, tipoValidacao);

            // A contact that was found has a Cod and is marked Modified; a new one has Cod 0 and
            // is added.
            if (contato.Cod > 0)
                _db.Entry(contato).State = EntityState.Modified;
            else
                _db.TAB_ProvedoresContatos.Add(contato);

            // With persisteEntidade false, the change stays pending in the shared context until
            // SaveChanges is called elsewhere.
            if (persisteEntidade)
                _db.SaveChanges();

            return contato;
        }

        /// <summary>
        /// Does no duplicate check, so callers look the number up first, as ProvedorWhatsapp does.
        /// SaveChanges runs at once so the row gets its Cod.
        /// </summary>
        public TAB_ProvedoresContatos Novo(MV_ProvedoresContatos mvProvedoresContatos, bool persisteEntidade)
        {
            var contato = new TAB_ProvedoresContatos();

            contato = MontaEntidade(mvProvedoresContatos, contato, TipoDeValidacao.NovaEntidade);

            _db.TAB_ProvedoresContatos.Add(contato);
            _db.SaveChanges();

            return contato;
        }

        private TAB_ProvedoresContatos MontaEntidade(MV_ProvedoresContatos mvProvedoresContatos, TAB_ProvedoresContatos contato, TipoDeValidacao tipoValidacao)
        {
            // Numero is always copied, even when the origin is kept.
            contato.Numero = mvProvedoresContatos.Numero;

            if (mvProvedoresContatos.AtualizarOrigem || tipoValidacao == TipoDeValidacao.NovaEntidade)
            {
                contato.OrigemContato = mvProvedoresContatos.Origem;

                // All four codes are cleared first, so a contact that moves from Cliente to
                // Funcionario keeps only the staff code.
                contato.CodClientes = null;
                contato.CodFuncionarios = null;
                contato.CodTelefones = null;
                contato.CodUsuarios = null;

                switch (mvProvedoresContatos.Origem)
                {
                    case OrigemContato.Cliente:
                        contato.CodClientes = mvProvedoresContatos.CodClientes;
                        // The description is the linked client's Descricao, or null when no client
                        // has that code.
                        contato.Descricao = _db.TAB_Clientes.Where(x => x.Cod == contato.CodClientes)
                                                                .Select(x => x.Descricao)
                                                                .FirstOrDefault();
                        break;
                    case OrigemContato.Funcionario:
                        contato.CodFuncionarios = mvProvedoresContatos.CodFuncionarios;
                        contato.Descricao = _db.TAB_Funcionarios.Where(x => x.Cod == contato.CodFuncionarios)
                                                                .Select(x => x.Descricao)
                                                                .FirstOrDefault();
                        break;
                    case OrigemContato.Telefone:
                        contato.CodClientes = mvProvedoresContatos.CodClientes;
                        contato.CodTelefones = mvProvedoresContatos.CodTelefones;
                        contato.Descricao = _db.TAB_Clientes.Where(x => x.Cod == contato.CodClientes)
                                                                .Select(x => x.Descricao)
                                                                .FirstOrDefault();
                        break;
                    case OrigemContato.Usuario:
                        contato.CodUsuarios = mvProvedoresContatos.CodUsuarios;
                        contato.Descricao = _db.TAB_Usuarios.Where(x => x.Cod == contato.CodUsuarios)
                                                            .Select(x => x.Descricao)
                                                            .FirstOrDefault();
                        break;
                    case OrigemContato.Avulso:
                        // Only Avulso takes the given Descricao as is.
                        contato.Descricao = mvProvedoresContatos.Descricao;
                        break;
                }
            }
            // For an origin with no case above, the codes stay null and Descricao keeps its
            // previous value.
            return contato;
        }
    }
}
