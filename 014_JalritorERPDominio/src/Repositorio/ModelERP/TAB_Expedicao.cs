namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    #region Usings

    using System;
    using System.Collections.Generic;

    using Jalritor.Util;
    using Jalritor.ERP.Dominio.Repositorio.ModelFrota;

    #endregion

    /// <summary>
    /// Tabela de expedicoes.
    /// </summary>
    public class TAB_Expedicao
    {
        #region Construtores

        /// <summary>
        /// Inicializa uma nova instância da classe <see cref="TAB_Expedicao"/>.
        /// </summary>
        public TAB_Expedicao()
        {
            // The stub collection is created here so a new dispatch can take stubs before it is
            // saved, and code reading it never meets null on a fresh instance. When a dispatch is
            // loaded, Entity Framework fills or replaces this collection with the tracked stubs.
            // That replacement and lazy loading rely on the navigation properties staying virtual
            // and public. Most keys here are nullable, so a dispatch may exist without a company,
            // status, carrier, route or responsible employee. TipoExpedicao is not nullable, so a
            // dispatch built without setting it carries the enum's default value. HoraSaida is
            // plain text kept apart from DataSaida, so the two must be read together to get the
            // departure moment.
            this.TAB_ExpedicaoCanhotos = new HashSet<TAB_ExpedicaoCanhotos>();
        }

        #endregion Construtores

        #region Propriedades

        /// <summary>
        /// Obtém ou define o código da expedicao.
        /// </summary>
        public int Cod { get; set; }

        /// <summary>
        /// Obtém ou define o código da empresa.
        /// </summary>
        public int? CodEmpresas { get; set; }

        /// <summary>
        /// Obtém ou define a data da expedição
        /// </summary>
        public DateTime? Data { get; set; }

        /// <summary>
        /// Obtém ou define o código do usuário que criou a expedição.
        /// </summary>
        public int? CodUsuarioCriacao { get; set; }

        /// <summary>
        /// Obtém ou define o código do status da expedição.
        /// </summary>
        public int? CodExpedicaoStatus { get; set; }

        /// <summary>
        /// Obtém ou define o tipo do frete da expedição.
        /// </summary>
        public ModalidadeDeFrete? TipoFrete { get; set; }

        /// <summary>
        /// Obtém ou define o código do transportador que irá carregar esta nota.
        /// </summary>
        public int? CodTransportador { get; set; }

        /// <summary>
        /// Obtém ou define a placa do transportador.
        /// </summary>
        public string PlacaTransportador { get; set; }

        /// <summary>
        /// Obtém ou define a UF do transportador.
        /// </summary>
        public string UFTransportador { get; set; }

        /// <summary>
        /// Obtém ou define a data de saída da mercadoria da nota.
        /// </summary>
        public DateTime? DataSaida { get; set; }

        /// <summary>
        /// Obtém ou define a hora da saída da nota.
        /// </summary>
        public string HoraSaida { get; set; }

        /// <summary>
        /// Obtém ou define o código das informações do veículo do cliente.
        /// </summary>
        public int? CodClientesVeiculos { get; set; }

        /// <summary>
        /// Obtém ou define a data de fechamento da nota, quando ela não poderá mais ser alterada.
        /// </summary>
        public DateTime? DataFechamento { get; set; }

        /// <summary>
        /// Obtém ou define a mensagem interna da nota.
        /// </summary>
        public string MensagemNota { get; set; }

        /// <summary>
        /// Obtém ou define uma observação referente à expedição.
        /// </summary>
        public string Observacao { get; set; }

        /// <summary>
        /// Obtém ou define o código do funcionario que será responsável pela expedição.
        /// </summary>
        public int? CodFuncionarios { get; set; }

        #region Novos Campos em 20/03/2024

        /// <summary>
        /// Tipo de expedição
        /// </summary>
        public TipoExpedicao TipoExpedicao { get; set; }

        /// <summary>
        /// Código do status de logística do pedido 
        /// </summary>
        public int? CodPedidosStatusLogistica { get; set; }

        /// <summary>
        /// Código da rota 
        /// </summary>
        public int? CodRotas { get; set; }

        /// <summary>
        /// Referência da expedição
        /// </summary>
        public string Identificacao { get; set; }

        #endregion

        #endregion

        #region Navegação

        /// <summary>
        /// Obtém ou define a rota da expedição.
        /// </summary>
        public virtual frota_TAB_Rotas frota_TAB_Rotas { get; set; }

        /// <summary>
        /// Obtém ou define os canhotos da expedição.
        /// </summary>
        public virtual ICollection<TAB_ExpedicaoCanhotos> TAB_ExpedicaoCanhotos { get; set; }

        #endregion
    }
}
