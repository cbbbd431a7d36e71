/*
 * Plain stand-in for tef.dll, the Accipiens TEF card terminal library that the PDV's
 * MOD_TEFAccipiens calls through P/Invoke (ProcessaTransacao). There is no terminal, card or
 * acquirer: the request line is checked and answered at once through the files the PDV reads in
 * the exchange folder C:\ATEF\ (under Mono "C:/ATEF/" below the working folder, made here when
 * missing, as the terminal's own software would have it):
 *   result.txt   first line "0" when approved, "1" when refused (written last: the PDV waits on it)
 *   display.txt  the terminal's message (the refusal reason the PDV shows)
 *   CTnnnnnn.txt the approved sale's data (107 brand, 131 acquirer code, NSUHOST, M01 modality)
 *   MODALnnnnnn.txt  the sale's modality; its third line is the number of installments
 *   CTEFnnnnnn_k.txt a receipt, for a confirmed sale or a cancellation
 * (nnnnnn is the coupon number). The request is
 *   Funcao|IP|Empresa;CNPJ|PDV|Cupom|yyyyMMdd|HHmmss|Valor|Restricao|Flag|[Parcelas|]
 * Funcao 0 is a sale (Flag empty), its confirmation (Flag 1) or its undoing (Flag 0); Funcao 200
 * cancels a confirmed sale. A request is refused when the function is unknown or the store's CNPJ,
 * terminal, coupon, date, time or amount (comma decimal, above zero) is missing or malformed
 * (the CNPJ may come with its mask).
 * Build: cc -shared -fPIC -o <program folder>/libtef.dll.so tef.c (Mono finds "tef.dll" as
 * "libtef.dll.so" next to the program).
 */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <ctype.h>
#include <sys/stat.h>

#define PASTA "C:/ATEF/"
#define CAMPOS 12

static int digitos(const char *s, size_t n)
{
    if (n && strlen(s) != n) return 0;
    if (!*s) return 0;
    for (; *s; s++) if (!isdigit((unsigned char)*s)) return 0;
    return 1;
}

/* "51,00" in cents; -1 when malformed */
static long centavos(const char *s)
{
    const char *v = strchr(s, ',');
    if (!v || strlen(v + 1) != 2 || !isdigit((unsigned char)v[1]) || !isdigit((unsigned char)v[2]) || v == s) return -1;
    long reais = 0;
    for (const char *c = s; c < v; c++) {
        if (*c == '.') continue;
        if (!isdigit((unsigned char)*c)) return -1;
        reais = reais * 10 + (*c - '0');
    }
    return reais * 100 + (v[1] - '0') * 10 + (v[2] - '0');
}

static void grava(const char *nome, const char *texto)
{
    char caminho[512];
    snprintf(caminho, sizeof caminho, "%s%s", PASTA, nome);
    FILE *f = fopen(caminho, "w");
    if (!f) return;
    fputs(texto, f);
    fclose(f);
}

static void resultado(int aprovado, const char *mensagem)
{
    char linha[256];
    grava("display.txt", mensagem);
    snprintf(linha, sizeof linha, "%d\r\n", aprovado ? 0 : 1);
    grava("result.txt", linha);
}

/* A receipt under a name not yet taken: CTEFnnnnnn_1.txt, _2 ... */
static void comprovante(const char *cupom, const char *texto)
{
    char nome[64], caminho[512];
    struct stat st;
    for (int k = 1; k < 1000; k++) {
        snprintf(nome, sizeof nome, "CTEF%s_%d.txt", cupom, k);
        snprintf(caminho, sizeof caminho, "%s%s", PASTA, nome);
        if (stat(caminho, &st) != 0) {
            grava(nome, texto);
            return;
        }
    }
}

/* A host NSU for the sale, from its date, time and coupon. */
static void nsu(char *saida, size_t n, const char *data, const char *hora, const char *cupom)
{
    unsigned long h = 5381;
    for (const char *s = data; *s; s++) h = h * 33 + (unsigned char)*s;
    for (const char *s = hora; *s; s++) h = h * 33 + (unsigned char)*s;
    for (const char *s = cupom; *s; s++) h = h * 33 + (unsigned char)*s;
    snprintf(saida, n, "%09lu", h % 1000000000UL);
}

void ProcessaTransacao(const char *comandos)
{
    char copia[2048], *campo[CAMPOS] = {0}, texto[2048], nome[64], numero[16];
    int n = 0;

    mkdir("C:", 0777);
    mkdir(PASTA, 0777);

    snprintf(copia, sizeof copia, "%s", comandos ? comandos : "");
    for (char *p = copia; n < CAMPOS; ) {
        campo[n++] = p;
        char *barra = strchr(p, '|');
        if (!barra) break;
        *barra = '\0';
        p = barra + 1;
    }
    for (int i = 0; i < CAMPOS; i++) if (!campo[i]) campo[i] = "";

    const char *funcao = campo[0], *empresa = campo[2], *pdv = campo[3], *cupom = campo[4];
    const char *data = campo[5], *hora = campo[6], *flag = campo[9];
    const char *loja = strchr(empresa, ';');
    char cnpj[32] = "";
    for (size_t k = 0; loja && *++loja && k + 1 < sizeof cnpj; )
        if (!strchr("./-", *loja)) cnpj[k++] = *loja, cnpj[k] = '\0';
    long valor = centavos(campo[7]);
    int parcelas = atoi(campo[10]);

    const char *erro = NULL;
    if (strcmp(funcao, "0") && strcmp(funcao, "200")) erro = "FUNCAO NAO SUPORTADA";
    else if (!digitos(cnpj, 14)) erro = "CNPJ DO ESTABELECIMENTO INVALIDO";
    else if (!digitos(pdv, 8)) erro = "TERMINAL INVALIDO";
    else if (!digitos(cupom, 6)) erro = "CUPOM INVALIDO";
    else if (!digitos(data, 8) || !digitos(hora, 6)) erro = "DATA OU HORA INVALIDA";
    else if (valor <= 0) erro = "VALOR INVALIDO";
    if (erro) {
        snprintf(texto, sizeof texto, "TRANSACAO NEGADA: %s", erro);
        resultado(0, texto);
        return;
    }

    const char *operacao = strcmp(funcao, "200") == 0 ? "CANCELAMENTO" : *flag == '1' ? "VENDA CONFIRMADA" : "";
    if (*operacao) {
        snprintf(texto, sizeof texto,
                 "COMPROVANTE TEF\r\n%s\r\nCNPJ %s  PDV %s\r\nCUPOM %s  %c%c/%c%c/%c%c%c%c %c%c:%c%c:%c%c\r\nVALOR R$ %ld,%02ld\r\n",
                 operacao, cnpj, pdv, cupom, data[6], data[7], data[4], data[5], data[0], data[1], data[2], data[3],
                 hora[0], hora[1], hora[2], hora[3], hora[4], hora[5], valor / 100, valor % 100);
        comprovante(cupom, texto);
        resultado(1, strcmp(funcao, "200") == 0 ? "CANCELAMENTO APROVADO" : "TRANSACAO CONFIRMADA");
        return;
    }
    if (*flag == '0') {
        resultado(1, "TRANSACAO DESFEITA");
        return;
    }

    /* a sale: approved on a credit card, in the installments asked for (one when none) */
    nsu(numero, sizeof numero, data, hora, cupom);
    snprintf(texto, sizeof texto, "107=VISA\r\n131=125\r\nNSUHOST=%s\r\nM01=01\r\n", numero);
    snprintf(nome, sizeof nome, "CT%s.txt", cupom);
    grava(nome, texto);
    snprintf(texto, sizeof texto, "CREDITO\r\n%s\r\n%d\r\n", campo[8], parcelas > 0 ? parcelas : 1);
    snprintf(nome, sizeof nome, "MODAL%s.txt", cupom);
    grava(nome, texto);
    resultado(1, "TRANSACAO APROVADA");
}
