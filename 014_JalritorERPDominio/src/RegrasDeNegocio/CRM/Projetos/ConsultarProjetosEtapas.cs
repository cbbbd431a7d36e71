using System;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos
{
    public partial class ConsultarProjetosEtapas
    {
        private Repositorio.DataBaseEntities _db;
        public ConsultarProjetosEtapas(Repositorio.DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new Repositorio.DataBaseEntities();
        }

        public void CarregarEtapasProjeto(int codProjetos, out Entidades.MV_ProjetosEtapas mv_ProjetosEtapas, bool carregarDescricaoAtividade = false, bool mostrarTarefas = false)
        {
            mv_ProjetosEtapas = new Entidades.MV_ProjetosEtapas();
            List<Entidades.Etapas> etapas = (
                from eta in _db.crm_TAB_ProjetosEtapas
                join proj in _db.crm_TAB_Projetos on eta.CodProjetos equals proj.Cod
                where eta.CodProjetos == codProjetos
                select new Entidades.Etapas
                {
                    Cod = eta.Cod,
                    Nivel = eta.Nivel,
                    Descricao = eta.Descricao,
                    DataPrevisao = eta.DataPrevisao,
                    CodProjetos = proj.Cod,
                    CodAtividadesGrupos = proj.CodAtividadesGrupos,
                    CodClientes = proj.CodClientes,
                    CodUsuarioResponsavel = proj.CodUsuariosResponsavel,
                    MinutosPrevistos = eta.MinutosPrevistos
                }).ToList();

            // A missing project or null planned hours counts as 0.
            int horasPrevistasProjeto = _db.crm_TAB_Projetos.Where(x => x.Cod == codProjetos).Select(x => x.HorasPrevista).FirstOrDefault() ?? 0;

            // A null stage code and a stage code of 0 both count as having no stage.
            var atividadesSemEtapa = _db.crm_TAB_Atividades.Where(ati => ati.CodProjetos == codProjetos && (ati.CodProjetosEtapas ?? 0) == 0).Select(ati => new { Cod = ati.Cod });
            // Leftover planned minutes equal project hours times 60 minus all stage minutes. For
            // example, 10 hours with stages of 400 minutes leaves 200. The result may be zero or
            // negative.
            int MinutosPrevistosSemEtapa = (horasPrevistasProjeto * 60) - etapas.Sum(x => x.MinutosPrevistos ?? 0);

            // The "no stage" entry is also added when activities lack a stage, even if it carries
            // zero or negative minutes.
            if (MinutosPrevistosSemEtapa > 0 || atividadesSemEtapa.Count() > 0)
            {
                // Code 0 lets the sums below pick up activities whose stage code is 0.
                Entidades.Etapas etapa = new Entidades.Etapas
                {
                    Cod = 0,
                    Descricao = "SEM ETAPA",
                    CodProjetos = codProjetos
                };

                // With no stages, the group, client and responsible user stay at their defaults.
                if (etapas.Count > 0)
                {
                    etapa.CodAtividadesGrupos = etapas[0].CodAtividadesGrupos;
                    etapa.CodClientes = etapas[0].CodClientes;
                    etapa.CodUsuarioResponsavel = etapas[0].CodUsuarioResponsavel;
                }

                etapa.MinutosPrevistos = MinutosPrevistosSemEtapa;

                etapas.Add(etapa);
            }
            etapas = etapas.OrderBy(x => x.Nivel).ToList();

            // Activities load once and are reused for every stage's used and billed sums.
            mv_ProjetosEtapas.Atividades = CarregarAtividadesEtapasProjeto(codProjetos, -1, carregarDescricaoAtividade, mostrarTarefas);

            foreach (var etapa in etapas)
            {
                etapa.HorasUtilizadasInt = mv_ProjetosEtapas.Atividades.Where(x => x.CodProjetosEtapas == etapa.Cod).Sum(x => x.HorasUtilizadasInt);
                etapa.HorasCobradasInt = mv_ProjetosEtapas.Atividades.Where(x => x.CodProjetosEtapas == etapa.Cod).Sum(x => x.HorasCobradasInt);
            }

            mv_ProjetosEtapas.Etapas = etapas;
        }
        
        public List<Entidades.ProjetosEtapas> ConsultaEtapasProjeto(int codProjetos) {
            return (from eta in _db.crm_TAB_ProjetosEtapas
             where eta.CodProjetos == codProjetos
             select new Entidades.ProjetosEtapas()
             {
                Cod = eta.Cod,
                Nivel = eta.Nivel,
                Descricao = eta.Descricao,
                DataPrevisao = eta.DataPrevisao,
                MinutosPrevistos = eta.MinutosPrevistos
              }).ToList();
        }

    }
}
