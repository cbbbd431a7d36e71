using System;

namespace Jalritor.ERP.Dominio.Relatorios.CRM.Projetos
{
    /// <summary>
    /// Header row of the project printout (data set MV_Projeto). The people are contacts, as the
    /// project's members and news name them.
    /// </summary>
    public class MV_Projeto
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }
        public string Cliente { get; set; }
        public string Responsavel { get; set; }
        public string Patrocinador { get; set; }
        public string ResponsavelTecnico { get; set; }
        public DateTime DataCriacao { get; set; }
        public DateTime? DataPrevisaoEntrega { get; set; }
        public DateTime? DataFinalizacao { get; set; }
        public int? HorasPrevista { get; set; }
        public string Texto { get; set; }
    }

    /// <summary>
    /// A stage with its billed and used hours; only the first row carries the project totals.
    /// </summary>
    public class MV_ProjetoEtapa
    {
        public int CodEtapa { get; set; }
        public string Nivel { get; set; }
        public string Descricao { get; set; }
        public string HorasCobradas { get; set; }
        public string HorasUtilizadas { get; set; }
        public string HorasCobradasTotal { get; set; }
        public string HorasUtilizadasTotal { get; set; }
        public DateTime DataInicio { get; set; }
        public DateTime DataPrevisao { get; set; }
    }

    /// <summary>
    /// An activity of a stage, for the stage's subreport.
    /// </summary>
    public class MV_ProjetoEtapaAtividade
    {
        public int CodEtapa { get; set; }
        public DateTime? DataPrevisao { get; set; }
        public string Titulo { get; set; }
        public string Descricao { get; set; }
        public string HorasCobradas { get; set; }
        public string HorasUtilizadas { get; set; }
        public string UsuarioResponsavel { get; set; }
    }

    public class MV_ProjetoMembro
    {
        public string UsuarioDescricao { get; set; }
        public string Funcao { get; set; }
    }

    public class MV_ProjetoNoticia
    {
        public DateTime Data { get; set; }
        public string Titulo { get; set; }
        public string Texto { get; set; }
        public string UsuarioDescricao { get; set; }
    }

    public class MV_ProjetoRecurso
    {
        public string Descricao { get; set; }
    }

    public class MV_ProjetoRequisito
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }
    }
}
