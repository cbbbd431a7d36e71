/*
 * Stand-in for EmuladorSat.dll, the SAT CF-e emulator library that Jalritor.SAT's Emulador driver
 * calls (EnviarDadosVenda, CancelarUltimaVenda, ConsultarSAT, AssociarAssinatura; cdecl, ANSI
 * strings). It works offline like a SAT in test mode: it checks the request, numbers the coupon,
 * builds its 44-digit access key (check digit modulo 11), completes the CF-e XML, and answers in the
 * pipe-separated SAT format with the XML in Base64. Nothing is sent anywhere and no real signature
 * is made: the QR-code signature field is a digest of the key, 344 Base64 characters long.
 * Build: cc -shared -fPIC -o libEmuladorSat.dll.so emuladorsat.c
 */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <time.h>

#define SERIE_SAT "900004019"
#define CUF "35"

static char *resposta = NULL;
static char ultima_chave[48] = "";
static char ultimo_total[32] = "";
static char ultimo_doc[32] = "";
static int ultimo_ncf = 0;

static const char *b64 = "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789+/";

static char *base64(const unsigned char *in, size_t n)
{
    char *out = malloc(4 * ((n + 2) / 3) + 1), *p = out;
    for (size_t i = 0; i < n; i += 3) {
        unsigned v = in[i] << 16 | (i + 1 < n ? in[i + 1] << 8 : 0) | (i + 2 < n ? in[i + 2] : 0);
        *p++ = b64[v >> 18 & 63];
        *p++ = b64[v >> 12 & 63];
        *p++ = i + 1 < n ? b64[v >> 6 & 63] : '=';
        *p++ = i + 2 < n ? b64[v & 63] : '=';
    }
    *p = 0;
    return out;
}

static const char *responder(const char *texto)
{
    free(resposta);
    resposta = strdup(texto);
    return resposta;
}

/* Text of the first <tag>...</tag> found after 'de' (the whole document when 'de' is NULL). */
static int valor_tag(const char *xml, const char *de, const char *tag, char *saida, size_t max)
{
    char abre[64], fecha[64];
    const char *inicio = xml;
    saida[0] = 0;
    if (de) { inicio = strstr(xml, de); if (!inicio) return 0; }
    snprintf(abre, sizeof abre, "<%s>", tag);
    snprintf(fecha, sizeof fecha, "</%s>", tag);
    const char *a = strstr(inicio, abre);
    if (!a) return 0;
    a += strlen(abre);
    const char *b = strstr(a, fecha);
    if (!b || (size_t)(b - a) >= max) return 0;
    memcpy(saida, a, b - a);
    saida[b - a] = 0;
    return 1;
}

static double numero(const char *s)
{
    char t[64];
    snprintf(t, sizeof t, "%s", s);
    for (char *p = t; *p; p++) if (*p == ',') *p = '.';
    return atof(t);
}

/* Sum of qCom x vUnCom of every item plus item vOutro, less the subtotal discount, plus the surcharge. */
static double total_cfe(const char *xml)
{
    double total = 0;
    char v[64];
    for (const char *det = strstr(xml, "<det"); det; det = strstr(det + 4, "<det")) {
        if (det[4] != ' ' && det[4] != '>') continue;
        double q = valor_tag(xml, det, "qCom", v, sizeof v) ? numero(v) : 0;
        double u = valor_tag(xml, det, "vUnCom", v, sizeof v) ? numero(v) : 0;
        const char *fim = strstr(det, "</det>");
        const char *outro = strstr(det, "<vOutro>");
        total += q * u + (outro && fim && outro < fim && valor_tag(xml, det, "vOutro", v, sizeof v) ? numero(v) : 0);
    }
    if (valor_tag(xml, "<DescAcrEntr>", "vDescSubtot", v, sizeof v)) total -= numero(v);
    if (valor_tag(xml, "<DescAcrEntr>", "vAcresSubtot", v, sizeof v)) total += numero(v);
    return total;
}

/* Access key: cUF, AAMM, CNPJ, model 59, SAT serial, coupon number, random code and check digit. */
static void montar_chave(const char *cnpj, int ncf, int cnf, char *chave)
{
    time_t t = time(NULL);
    struct tm *d = localtime(&t);
    snprintf(chave, 44, "%s%02d%02d%14.14s59%s%06d%06d", CUF, d->tm_year % 100, d->tm_mon + 1, cnpj, SERIE_SAT, ncf % 1000000, cnf % 1000000);
    for (char *p = chave; *p; p++) if (*p == ' ') *p = '0';
    int soma = 0, peso = 2;
    for (int i = 42; i >= 0; i--) { soma += (chave[i] - '0') * peso; peso = peso == 9 ? 2 : peso + 1; }
    int dv = 11 - soma % 11;
    chave[43] = (char)('0' + (dv >= 10 ? 0 : dv));
    chave[44] = 0;
}

/* Replaces the first 'marca' in 'xml' by 'marca' followed by 'inserir'. */
static char *inserir_apos(char *xml, const char *marca, const char *inserir)
{
    char *p = strstr(xml, marca);
    if (!p) return xml;
    p += strlen(marca);
    size_t antes = p - xml;
    char *novo = malloc(strlen(xml) + strlen(inserir) + 1);
    memcpy(novo, xml, antes);
    strcpy(novo + antes, inserir);
    strcat(novo, p);
    free(xml);
    return novo;
}

static char *assinatura_qrcode(const char *chave)
{
    unsigned char bytes[256];
    unsigned h = 2166136261u;
    for (int i = 0; i < 256; i++) {
        h = (h ^ (unsigned char)chave[i % 44]) * 16777619u;
        bytes[i] = (unsigned char)(h >> 24);
    }
    return base64(bytes, sizeof bytes);
}

static const char *emitir(int sessao, const char *xml_entrada, const char *abre_inf, const char *codigo_ok,
                          const char *mensagem_ok, double total, const char *doc)
{
    char cnpj[32] = "", chave[48], ide[512], atributos[160], carimbo[16], valor[32];
    valor_tag(xml_entrada, "<emit>", "CNPJ", cnpj, sizeof cnpj);
    ultimo_ncf++;
    montar_chave(cnpj, ultimo_ncf, (int)(((unsigned)sessao * 7919u) % 1000000u), chave);

    time_t t = time(NULL);
    struct tm *d = localtime(&t);
    strftime(carimbo, sizeof carimbo, "%Y%m%d%H%M%S", d);
    snprintf(valor, sizeof valor, "%.2f", total);

    char *xml = strdup(xml_entrada);
    snprintf(atributos, sizeof atributos, " Id='CFe%s' versao='0.07' versaoSB='010000'", chave);
    xml = inserir_apos(xml, abre_inf, atributos);
    snprintf(ide, sizeof ide, "<cUF>%s</cUF><cNF>%.6s</cNF><mod>59</mod><nserieSAT>%s</nserieSAT><nCFe>%06d</nCFe>"
             "<dEmi>%.8s</dEmi><hEmi>%.6s</hEmi><cDV>%c</cDV><tpAmb>2</tpAmb>",
             CUF, chave + 37, SERIE_SAT, ultimo_ncf, carimbo, carimbo + 8, chave[43]);
    xml = inserir_apos(xml, "<ide>", ide);
    char vcfe[64];
    snprintf(vcfe, sizeof vcfe, "<vCFe>%s</vCFe>", valor);
    xml = inserir_apos(xml, "<total>", vcfe);

    char *arquivo = base64((const unsigned char *)xml, strlen(xml));
    char *qr = assinatura_qrcode(chave);
    size_t n = strlen(arquivo) + strlen(qr) + 512;
    char *texto = malloc(n);
    snprintf(texto, n, "%d|%s|0000|%s|||%s|%s|CFe%s|%s|%s|%s", sessao, codigo_ok, mensagem_ok, arquivo, carimbo, chave, valor, doc, qr);
    snprintf(ultima_chave, sizeof ultima_chave, "CFe%s", chave);
    snprintf(ultimo_total, sizeof ultimo_total, "%s", valor);
    const char *r = responder(texto);
    free(xml); free(arquivo); free(qr); free(texto);
    return r;
}

const char *EnviarDadosVenda(int sessao, const char *codigoAtivacao, const char *dadosVenda)
{
    char texto[256], sign[1024] = "", doc[32] = "";
    if (!codigoAtivacao || !*codigoAtivacao) {
        snprintf(texto, sizeof texto, "%d|06001|0000|Código de ativação inválido.|||", sessao);
        return responder(texto);
    }
    if (!dadosVenda || !strstr(dadosVenda, "<CFe") || !strstr(dadosVenda, "<infCFe") || !strstr(dadosVenda, "<det")) {
        snprintf(texto, sizeof texto, "%d|06010|1999|Erro de validação do conteúdo.|||", sessao);
        return responder(texto);
    }
    if (!valor_tag(dadosVenda, "<ide>", "signAC", sign, sizeof sign) || !*sign) {
        snprintf(texto, sizeof texto, "%d|06010|1085|Rejeição: Assinatura do Aplicativo Comercial não é válida.|||", sessao);
        return responder(texto);
    }
    if (!valor_tag(dadosVenda, "<dest>", "CNPJ", doc, sizeof doc)) valor_tag(dadosVenda, "<dest>", "CPF", doc, sizeof doc);
    snprintf(ultimo_doc, sizeof ultimo_doc, "%s", doc);
    return emitir(sessao, dadosVenda, "<infCFe", "06000", "Emitido com sucesso + conteúdo notas.", total_cfe(dadosVenda), doc);
}

const char *CancelarUltimaVenda(int sessao, const char *codigoAtivacao, const char *chave, const char *dadosCancelamento)
{
    char texto[256];
    if (!codigoAtivacao || !*codigoAtivacao) {
        snprintf(texto, sizeof texto, "%d|07001|0000|Código de ativação inválido.|||", sessao);
        return responder(texto);
    }
    if (!chave || !*ultima_chave || strcmp(chave, ultima_chave) != 0) {
        snprintf(texto, sizeof texto, "%d|07007|1412|Rejeição: CF-e de cancelamento não corresponde ao último CF-e emitido.|||", sessao);
        return responder(texto);
    }
    if (!dadosCancelamento || !strstr(dadosCancelamento, "<CFeCanc")) {
        snprintf(texto, sizeof texto, "%d|07007|1999|Erro de validação do conteúdo.|||", sessao);
        return responder(texto);
    }
    double total = numero(ultimo_total);
    char doc[32];
    snprintf(doc, sizeof doc, "%s", ultimo_doc);
    const char *r = emitir(sessao, dadosCancelamento, "<infCFe", "07000", "Cupom cancelado com sucesso + conteúdo CF-e-SAT cancelado.", total, doc);
    ultima_chave[0] = 0;
    return r;
}

const char *ConsultarSAT(int sessao)
{
    char texto[128];
    snprintf(texto, sizeof texto, "%d|08000|SAT em operação||", sessao);
    return responder(texto);
}

const char *AssociarAssinatura(int sessao, const char *codigoAtivacao, const char *CNPJvalue, const char *assinaturaCNPJs)
{
    char texto[160];
    if (!codigoAtivacao || !*codigoAtivacao)
        snprintf(texto, sizeof texto, "%d|13001|Código de ativação inválido.||", sessao);
    else if (!CNPJvalue || strlen(CNPJvalue) != 28 || !assinaturaCNPJs || strlen(assinaturaCNPJs) == 0)
        snprintf(texto, sizeof texto, "%d|13002|Erro de comunicação com a SEFAZ.||", sessao);
    else {
        snprintf(texto, sizeof texto, "%d|13000|Assinatura do AC Registrada||", sessao);
    }
    return responder(texto);
}
