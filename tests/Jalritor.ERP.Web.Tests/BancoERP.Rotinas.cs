// The rows the Azure DevOps webhooks read: their token, a developer user known to Azure DevOps, a CRM
// activity in a sprint with a task (and its time) linked to a work item, and the CRM status an "Active" work item
// stands for.
using System;
using Jalritor.ERP.Dominio.ApiControllers;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Web.Tests
{
    internal static partial class BancoERP
    {
        public const string TokenAzureDevops = "6e31f0a8-azure-devops";
        public const string UsuarioAzureDevops = "dev@agroloja.test";
        public const int CodContatoDesenvolvedor = 9;
        public const int StatusAtivo = 144;
        public const int IdWorkItemTarefa = 4242;

        public static int CodAtividadeAzure { get; private set; }
        public static int CodTarefaAzure { get; private set; }

        private static void CriarRotinas(DataBaseEntities db)
        {
            // Azure DevOps: its token, a developer, an activity in a sprint with a task of a work item
            var usuario = db.TAB_Usuarios.Local[0];
            db.TAB_TokenAPI.Add(new TAB_TokenAPI { CodUsuarios = usuario.Cod, TipoAPI = TipoAPI.Integracao_Azure_Devops, Token = TokenAzureDevops });
            db.TAB_Usuarios.Add(new TAB_Usuarios { Descricao = "Desenvolvedor", Login = "dev", Ativo = true, CodFuncionarios = 1, CodContatos = CodContatoDesenvolvedor, UsuarioAzureDevops = UsuarioAzureDevops });
            db.crm_TAB_ConfiguracoesAtividades.Add(new crm_TAB_ConfiguracoesAtividades { State = "Active", CodAtividadesStatus = StatusAtivo });
            var sprint = db.crm_TAB_ConfiguracoesSprint.Add(new crm_TAB_ConfiguracoesSprint { Descricao = "Sprint 5", DataInicio = DateTime.Today.AddDays(-7), DataFim = DateTime.Today.AddDays(7) });
            db.SaveChanges();
            var atividade = db.crm_TAB_Atividades.Add(new crm_TAB_Atividades { CodAtividadesGrupos = 1, Status = 10, CodUsuariosResponsavel = 2, CodConfiguracoesSprint = sprint.Cod });
            db.SaveChanges();
            CodAtividadeAzure = atividade.Cod;
            var tarefa = db.TAB_Tarefas.Add(new TAB_Tarefas { CodTarefasTipos = 1, CodAtividadesGrupos = 1, CodAtividades = atividade.Cod, CodConfiguracoesSprint = sprint.Cod, CodUsuarios = CodContatoDesenvolvedor, Data = DateTime.Today, Titulo = "Tarefa do work item", Previsao = DateTime.Today, DataFechamento = DateTime.Today });
            tarefa.TAB_TarefasAzureDevops = new TAB_TarefasAzureDevops { IdAzureDevops = IdWorkItemTarefa };
            db.SaveChanges();
            CodTarefaAzure = tarefa.Cod;
            db.TAB_TarefasTempos.Add(new TAB_TarefasTempos { CodTarefas = tarefa.Cod, DataInicio = DateTime.Today, HoraInicio = "08:00", Tempo = 30 });
            db.SaveChanges();
        }
    }
}
