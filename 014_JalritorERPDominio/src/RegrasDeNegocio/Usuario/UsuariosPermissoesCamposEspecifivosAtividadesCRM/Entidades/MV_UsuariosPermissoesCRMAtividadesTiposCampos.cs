/*
 * Flat view of one field-permission record: a key, one byte per CRM activity field, and two flags
 * for SLA and OLA use.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario.UsuariosPermissoesCamposEspecifivosAtividadesCRM.Entidades
{
    public class MV_UsuariosPermissoesCRMAtividadesTiposCampos
    {
        public int Cod { get; set; }
        /// <summary>
        /// The byte property names mirror the field names that
        /// GravarPermissoesCamposEspecificosAtividadesCRM switches on, which cover all of them
        /// except Valor and Solucao.
        /// </summary>
        public byte Titulo { get; set; }
        public byte Descricao { get; set; }
        public byte Solicitante { get; set; }
        public byte Prioridade { get; set; }
        public byte Sprint { get; set; }
        public byte Acompanhamento { get; set; }
        public byte DataPrevisao { get; set; }
        public byte TempoEstimado { get; set; }
        public byte Contrato { get; set; }
        public byte Itens_Produtos { get; set; }
        public byte Arquivos { get; set; }
        public byte Documentos { get; set; }
        public byte Valor { get; set; }
        public byte Produtos { get; set; }
        public byte Qualificacao { get; set; }
        public byte Projeto { get; set; }
        public byte Dados_de_Acesso { get; set; }
        public byte Responsavel { get; set; }
        public byte ProdutosFilhosCRM { get; set; }
        public byte DescricaoInterna { get; set; }
        public byte Analise { get; set; }
        public byte Solucao { get; set; }
        public byte Participantes { get; set; }
        public byte Matriz { get; set; }
        /// <summary>
        /// Plain booleans, unlike the byte field permissions.
        /// </summary>
        public bool UtilizaSLA { get; set; }
        public bool UtilizaOLA { get; set; }
    }
}
