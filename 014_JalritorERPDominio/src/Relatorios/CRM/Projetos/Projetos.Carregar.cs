/*
 * Fills ListaProjetos, the header data set of the project printout, from the context db and the
 * project code in filtros, both held by the partial class Projetos; the query runs when ToList is
 * reached.
 */
using System.Linq;

namespace Jalritor.ERP.Dominio.Relatorios.CRM.Projetos
{
    public partial class Projetos
    {
        /// <summary>
        /// The project's header row: its client and the contacts named as responsible, sponsor and
        /// technical lead (a contact that is missing leaves its name empty).
        /// </summary>
        private void CarregarProjeto()
        {
            // Each join ... into ... DefaultIfEmpty pair is a left outer join, so the project
            // still comes back when its client or any contact is missing; the (int?) casts let
            // nullable foreign keys be compared with the contacts' keys. An unknown project code
            // gives an empty list.
            ListaProjetos = (from p in db.crm_TAB_Projetos
                             join cli in db.TAB_Clientes on p.CodClientes equals cli.Cod into clientes
                             from cli in clientes.DefaultIfEmpty()
                             join resp in db.TAB_Contatos on p.CodUsuariosResponsavel equals resp.Cod into responsaveis
                             from resp in responsaveis.DefaultIfEmpty()
                             join pat in db.TAB_Contatos on p.CodContatosPatrocinador equals (int?)pat.Cod into patrocinadores
                             from pat in patrocinadores.DefaultIfEmpty()
                             join tec in db.TAB_Contatos on p.CodContatosResponsavelTecnico equals (int?)tec.Cod into tecnicos
                             from tec in tecnicos.DefaultIfEmpty()
                             where p.Cod == filtros.CodProjetos
                             select new MV_Projeto
                             {
                                 // The query is translated to SQL, so reading Descricao from an
                                 // absent joined row yields null instead of throwing.
                                 Cod = p.Cod,
                                 Descricao = p.Descricao,
                                 Cliente = cli.Descricao,
                                 Responsavel = resp.Descricao,
                                 Patrocinador = pat.Descricao,
                                 ResponsavelTecnico = tec.Descricao,
                                 DataCriacao = p.DataCriacao,
                                 DataPrevisaoEntrega = p.DataPrevisaoEntrega,
                                 DataFinalizacao = p.DataFinalizacao,
                                 HorasPrevista = p.HorasPrevista,
                                 Texto = p.Texto
                             }).ToList();
        }
    }
}
