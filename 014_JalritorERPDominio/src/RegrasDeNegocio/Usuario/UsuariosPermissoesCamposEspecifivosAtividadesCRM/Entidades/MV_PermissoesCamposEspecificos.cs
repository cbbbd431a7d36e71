/*
 * Describes one CRM activity field and the permission value chosen for it, turning a database
 * field name into a display label and supplying a default when no value was set.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario.UsuariosPermissoesCamposEspecifivosAtividadesCRM.Entidades
{
    public class MV_PermissoesCamposEspecificos
    {
        public int? Cod { get; set; }

        private string _descricao;
        /// <summary>
        /// The getter recomputes the label on every read and stores it back. A known field name
        /// maps to a fixed label, such as DataPrevisao to Data de Previsão; Matriz takes
        /// DescricaoMatriz; any other non-empty name is used as is. A value given through the
        /// setter survives only when DescricaoCampoBanco is null or empty.
        /// </summary>
        public string Descricao
        {
            get
            {

                switch (DescricaoCampoBanco)
                {
                    case "Titulo":
                        _descricao = "Título";
                        break;
                    case "Descricao":
                        _descricao = "Descrição";
                        break;
                    case "DataPrevisao":
                        _descricao = "Data de Previsão";
                        break;
                    case "TempoEstimado":
                        _descricao = "Tempo Estimado";
                        break;
                    case "Qualificacao":
                        _descricao = "Qualificação";
                        break;
                    case "Dados_de_Acesso":
                        _descricao = "Dados de Acesso";
                        break;
                    case "Responsavel":
                        _descricao = "Responsável";
                        break;
                    case "DescricaoInterna":
                        _descricao = "Descrição Interna";
                        break;
                    case "Produtos":
                        _descricao = "Produtos (CRM)";
                        break;
                    case "Itens_Produtos":
                        _descricao = "Produtos (ERP)";
                        break;
                    case "ProdutosFilhosCRM":
                        _descricao = "Itens de Produtos (CRM)";
                        break;
                    case "Matriz":
                        _descricao = DescricaoMatriz;
                        break;
                    default:
                        if (!string.IsNullOrEmpty(DescricaoCampoBanco))
                            _descricao = DescricaoCampoBanco;
                        break;
                }


                return _descricao;
            }

            set { _descricao = value; }
        }
        /// <summary>
        /// Database field name that drives Descricao and, in the writer, picks which column an
        /// entry with CodCamposEspecificos zero sets.
        /// </summary>
        public string DescricaoCampoBanco { get; set; }
        public string DescricaoMatriz { get; set; }
        public int CodCamposEspecificos { get; set; }

        private OpcoesCampoValor? _valor;
        /// <summary>
        /// Backed by a nullable field, so reading before any assignment returns
        /// OpcoesCampoValor.Branco.
        /// </summary>
        public OpcoesCampoValor Valor
        {
            get
            {
                if (_valor == null)
                    return OpcoesCampoValor.Branco;
                else
                    return _valor.Value;
            }
            set { _valor = value; }
        }
    }
}
