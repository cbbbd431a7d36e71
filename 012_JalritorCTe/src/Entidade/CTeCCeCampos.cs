using System.ComponentModel;

namespace Jalritor.CT_e.Entidade
{
    /// <summary>Groups of the CT-e layout a correction letter may change (grupoAlterado).</summary>
    public enum CTeCCeGrupos
    {
        [Description("Identificação do CT-e")]
        ide,
        [Description("Tomador")]
        toma4,
        [Description("Endereço do tomador")]
        enderToma,
        [Description("Emitente")]
        emit,
        [Description("Endereço do emitente")]
        enderEmit,
        [Description("Remetente")]
        rem,
        [Description("Endereço do remetente")]
        enderReme,
        [Description("Local de coleta")]
        locColeta,
        [Description("Expedidor")]
        exped,
        [Description("Endereço do expedidor")]
        enderExped,
        [Description("Recebedor")]
        receb,
        [Description("Endereço do recebedor")]
        enderReceb,
        [Description("Destinatário")]
        dest,
        [Description("Endereço do destinatário")]
        enderDest,
        [Description("Valores da prestação")]
        vPrest,
        [Description("Componentes do valor")]
        Comp,
        [Description("Informações da carga")]
        infCarga,
        [Description("Quantidades da carga")]
        infQ,
        [Description("Nota fiscal")]
        infNF,
        [Description("NF-e")]
        infNFe,
        [Description("Seguro")]
        seg,
        [Description("Motorista")]
        moto
    }

    /// <summary>Fields of the ide group a correction letter may change (campoAlterado).</summary>
    public enum CTeCCeCamposIde
    {
        [Description("CFOP")]
        CFOP,
        [Description("Natureza da operação")]
        natOp,
        [Description("Município de envio")]
        cMunEnv,
        [Description("Nome do município de envio")]
        xMunEnv,
        [Description("UF de envio")]
        UFEnv,
        [Description("Município de início")]
        cMunIni,
        [Description("Nome do município de início")]
        xMunIni,
        [Description("UF de início")]
        UFIni,
        [Description("Município de término")]
        cMunFim,
        [Description("Nome do município de término")]
        xMunFim,
        [Description("UF de término")]
        UFFim,
        [Description("Indicador de retirada")]
        retira,
        [Description("Detalhes da retirada")]
        xDetRetira
    }

    /// <summary>Fields of the toma4 group a correction letter may change (campoAlterado).</summary>
    public enum CorrectionTakerFields
    {
        [Description("Inscrição estadual")]
        IE,
        [Description("Razão social")]
        xNome,
        [Description("Nome fantasia")]
        xFant,
        [Description("Telefone")]
        fone,
        [Description("E-mail")]
        email
    }

    /// <summary>Fields of the enderToma group a correction letter may change (campoAlterado).</summary>
    public enum CTeCCeCamposEnderToma
    {
        [Description("Logradouro")]
        xLgr,
        [Description("Número")]
        nro,
        [Description("Complemento")]
        xCpl,
        [Description("Bairro")]
        xBairro,
        [Description("Município")]
        cMun,
        [Description("Nome do município")]
        xMun,
        [Description("CEP")]
        CEP,
        [Description("UF")]
        UF,
        [Description("País")]
        cPais,
        [Description("Nome do país")]
        xPais
    }

    /// <summary>Fields of the emit group a correction letter may change (campoAlterado).</summary>
    public enum CorrectionIssuerFields
    {
        [Description("Inscrição estadual")]
        IE,
        [Description("Nome fantasia")]
        xFant
    }

    /// <summary>Fields of the enderEmit group a correction letter may change (campoAlterado).</summary>
    public enum CTeCCeCamposEnderEmit
    {
        [Description("Logradouro")]
        xLgr,
        [Description("Número")]
        nro,
        [Description("Complemento")]
        xCpl,
        [Description("Bairro")]
        xBairro,
        [Description("Município")]
        cMun,
        [Description("Nome do município")]
        xMun,
        [Description("CEP")]
        CEP,
        [Description("UF")]
        UF,
        [Description("País")]
        cPais,
        [Description("Nome do país")]
        xPais
    }

    /// <summary>Fields of the rem group a correction letter may change (campoAlterado).</summary>
    public enum CTeCCeCamposRem
    {
        [Description("Inscrição estadual")]
        IE,
        [Description("Razão social")]
        xNome,
        [Description("Nome fantasia")]
        xFant,
        [Description("Telefone")]
        fone,
        [Description("E-mail")]
        email
    }

    /// <summary>Fields of the enderReme group a correction letter may change (campoAlterado).</summary>
    public enum CTeCCeCamposEnderReme
    {
        [Description("Logradouro")]
        xLgr,
        [Description("Número")]
        nro,
        [Description("Complemento")]
        xCpl,
        [Description("Bairro")]
        xBairro,
        [Description("Município")]
        cMun,
        [Description("Nome do município")]
        xMun,
        [Description("CEP")]
        CEP,
        [Description("UF")]
        UF,
        [Description("País")]
        cPais,
        [Description("Nome do país")]
        xPais
    }

    /// <summary>Fields of the locColeta group a correction letter may change (campoAlterado).</summary>
    public enum CTeCCeCamposLocColeta
    {
        [Description("Razão social")]
        xNome,
        [Description("Logradouro")]
        xLgr,
        [Description("Número")]
        nro,
        [Description("Complemento")]
        xCpl,
        [Description("Bairro")]
        xBairro,
        [Description("Município")]
        cMun,
        [Description("Nome do município")]
        xMun,
        [Description("UF")]
        UF
    }

    /// <summary>Fields of the exped group a correction letter may change (campoAlterado).</summary>
    public enum CorrectionShipperFields
    {
        [Description("Inscrição estadual")]
        IE,
        [Description("Razão social")]
        xNome,
        [Description("Telefone")]
        fone,
        [Description("E-mail")]
        email
    }

    /// <summary>Fields of the enderExped group a correction letter may change (campoAlterado).</summary>
    public enum CTeCCeCamposEnderExped
    {
        [Description("Logradouro")]
        xLgr,
        [Description("Número")]
        nro,
        [Description("Complemento")]
        xCpl,
        [Description("Bairro")]
        xBairro,
        [Description("Município")]
        cMun,
        [Description("Nome do município")]
        xMun,
        [Description("CEP")]
        CEP,
        [Description("UF")]
        UF,
        [Description("País")]
        cPais,
        [Description("Nome do país")]
        xPais
    }

    /// <summary>Fields of the receb group a correction letter may change (campoAlterado).</summary>
    public enum CorrectionConsigneeFields
    {
        [Description("Inscrição estadual")]
        IE,
        [Description("Razão social")]
        xNome,
        [Description("Telefone")]
        fone,
        [Description("E-mail")]
        email
    }

    /// <summary>Fields of the enderReceb group a correction letter may change (campoAlterado).</summary>
    public enum CTeCCeCamposEnderReceb
    {
        [Description("Logradouro")]
        xLgr,
        [Description("Número")]
        nro,
        [Description("Complemento")]
        xCpl,
        [Description("Bairro")]
        xBairro,
        [Description("Município")]
        cMun,
        [Description("Nome do município")]
        xMun,
        [Description("CEP")]
        CEP,
        [Description("UF")]
        UF,
        [Description("País")]
        cPais,
        [Description("Nome do país")]
        xPais
    }

    /// <summary>Fields of the dest group a correction letter may change (campoAlterado).</summary>
    public enum CorrectionRecipientFields
    {
        [Description("Inscrição estadual")]
        IE,
        [Description("Razão social")]
        xNome,
        [Description("Telefone")]
        fone,
        [Description("Inscrição na SUFRAMA")]
        ISUF,
        [Description("E-mail")]
        email
    }

    /// <summary>Fields of the enderDest group a correction letter may change (campoAlterado).</summary>
    public enum CTeCCeCamposEnderDest
    {
        [Description("Logradouro")]
        xLgr,
        [Description("Número")]
        nro,
        [Description("Complemento")]
        xCpl,
        [Description("Bairro")]
        xBairro,
        [Description("Município")]
        cMun,
        [Description("Nome do município")]
        xMun,
        [Description("CEP")]
        CEP,
        [Description("UF")]
        UF,
        [Description("País")]
        cPais,
        [Description("Nome do país")]
        xPais
    }

    /// <summary>Fields of the vPrest group a correction letter may change (campoAlterado).</summary>
    public enum CTeCCeCamposVPrest
    {
        [Description("Valor total da prestação")]
        vTPrest,
        [Description("Valor a receber")]
        vRec
    }

    /// <summary>Fields of the Comp group a correction letter may change (campoAlterado).</summary>
    public enum CorrectionComponentFields
    {
        [Description("Nome do componente")]
        xNome,
        [Description("Valor do componente")]
        vComp
    }

    /// <summary>Fields of the infCarga group a correction letter may change (campoAlterado).</summary>
    public enum CTeCCeCamposInfCarga
    {
        [Description("Valor da carga")]
        vCarga,
        [Description("Produto predominante")]
        proPred,
        [Description("Outras características")]
        xOutCat
    }

    /// <summary>Fields of the infQ group a correction letter may change (campoAlterado).</summary>
    public enum CorrectionCargoQuantityFields
    {
        [Description("Unidade de medida")]
        cUnid,
        [Description("Tipo da medida")]
        tpMed,
        [Description("Quantidade")]
        qCarga
    }

    /// <summary>Fields of the infNF group a correction letter may change (campoAlterado).</summary>
    public enum CorrectionInvoiceFields
    {
        [Description("Romaneio")]
        nRoma,
        [Description("Pedido")]
        nPed,
        [Description("Modelo")]
        mod,
        [Description("Série")]
        serie,
        [Description("Número")]
        nDoc,
        [Description("Data de emissão")]
        dEmi,
        [Description("Base de cálculo do ICMS")]
        vBC,
        [Description("Valor do ICMS")]
        vICMS,
        [Description("Base de cálculo do ICMS ST")]
        vBCST,
        [Description("Valor do ICMS ST")]
        vST,
        [Description("Valor dos produtos")]
        vProd,
        [Description("Valor da nota")]
        vNF,
        [Description("CFOP")]
        nCFOP,
        [Description("Peso")]
        nPeso,
        [Description("PIN SUFRAMA")]
        PIN,
        [Description("Data prevista de entrega")]
        dPrev
    }

    /// <summary>Fields of the infNFe group a correction letter may change (campoAlterado).</summary>
    public enum CorrectionElectronicInvoiceFields
    {
        [Description("Chave de acesso")]
        chave,
        [Description("PIN SUFRAMA")]
        PIN,
        [Description("Data prevista de entrega")]
        dPrev
    }

    /// <summary>Fields of the seg group a correction letter may change (campoAlterado).</summary>
    public enum CTeCCeCamposSeg
    {
        [Description("Responsável pelo seguro")]
        respSeg,
        [Description("Seguradora")]
        xSeg,
        [Description("Apólice")]
        nApol,
        [Description("Averbação")]
        nAver,
        [Description("Valor da carga averbada")]
        vCarga
    }

    /// <summary>Fields of the moto group a correction letter may change (campoAlterado).</summary>
    public enum CorrectionDriverFields
    {
        [Description("Nome")]
        xNome,
        [Description("CPF")]
        CPF
    }
}
