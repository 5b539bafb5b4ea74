#define _GNU_SOURCE
/*
 * Stand-in for the card-reader library scapi_ope.dll and for the Linkage Center (AMI) client and
 * server behind AMI_REQUEST. It is built to libscapi_ope.so, which Mono loads for
 * Lib "scapi_ope.dll".
 *
 * Card readers: every file in the readers folder (SCAPI_READERS, default stubs/readers) is a
 * reader named after the file. An empty file is a reader with no card; otherwise its lines
 * describe the card: ATR=, PID=, CID=, MOI= (the data block ReadData slices), APPLETS= (applet IDs
 * in hex, comma separated), PIN= (the card's PIN) and TYPED= (the PIN its holder types on the
 * reader's pad).
 *
 * Linkage Center: the registry folder (AMI_REGISTRY, default stubs/registry) holds officers.txt
 * (one officer PID a line) and one JSON record a file as SERVICE/PID.json. A reply is the request
 * code (4 bytes), the return status (5 bytes, "00000" for success) and the payload.
 *
 * Results go into the caller's buffers: a fixed-size field writes only its own characters, never
 * more than the buffer holds and no NUL inside it.
 */
#include <dirent.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <time.h>
#include <unistd.h>

#define OK 0
#define SCAPI_FAILED (-1)
#define INCORRECT_PIN 1001
#define PIN_BLOCKED 1002
#define SECURITY_NOT_SATISFIED 1023
#define CONDITION_NOT_SATISFIED 1024
#define APPLICATION_NOT_EXIST 1101
#define INPUT_INCORRECT 1202
#define UNKNOWN_READER 2001
#define NO_CARD_PRESENT 2002
#define READER_NOT_OPEN 2003
#define AMI_CANT_CONNECT 0x6B
#define AMI_MESSAGE_TOO_LARGE 0x73
#define PIN_TRIES 3
#define MOI_AID "A000000054480001"
#define ADM_AID "A000000084060002"

#ifndef DEFAULT_READERS
#define DEFAULT_READERS "stubs/readers"
#endif
#ifndef DEFAULT_REGISTRY
#define DEFAULT_REGISTRY "stubs/registry"
#endif

typedef struct {
    int open;
    char atr[128], pid[32], cid[32], moi[1024], applets[512], pin[32], typed[32];
    char selected[64];
    int pin_verified;
} Card;

typedef struct {
    char cid[32], pid[32], xkey[33], tkey[33];
} Session;

static Card card;
static Session sessions[32];
static int session_count;
static struct { char cid[32]; int tries; } pin_tries[32];
static int pin_tries_count;

static const char *setting(const char *name, const char *fallback)
{
    const char *v = getenv(name);
    return v && *v ? v : fallback;
}

/* Copies text into a caller's buffer of cap bytes, writing no NUL. */
static int put(char *buf, int cap, const char *text, int len)
{
    if (len > cap) len = cap;
    if (len > 0) memcpy(buf, text, len);
    return len;
}

static int fail(int *status, int code)
{
    if (status) *status = code;
    return SCAPI_FAILED;
}

/* A 256-bit digest made of four FNV-1a lanes, printed as 64 hex characters. */
static void digest(const char *a, const char *b, int blen, char out[65])
{
    for (int lane = 0; lane < 4; lane++) {
        uint64_t h = 1469598103934665603ULL ^ (uint64_t)(lane + 1) * 0x9E3779B97F4A7C15ULL;
        for (const char *p = a; *p; p++) { h ^= (unsigned char)*p; h *= 1099511628211ULL; }
        h ^= 0xFF; h *= 1099511628211ULL;
        for (int i = 0; i < blen; i++) { h ^= (unsigned char)b[i]; h *= 1099511628211ULL; }
        h ^= h >> 33; h *= 0xFF51AFD7ED558CCDULL; h ^= h >> 33;
        sprintf(out + lane * 16, "%016llX", (unsigned long long)h);
    }
}

/* What a card computes: its key comes from its card number. */
static void card_mac(const char *cid, const char *purpose, const char *in, int len, char out[65])
{
    char key[65], label[128];
    digest("card-key", cid, (int)strlen(cid), key);
    snprintf(label, sizeof label, "%s:%s", purpose, key);
    digest(label, in, len, out);
}

static void envelope(int mode, const char *in, int len, char out[65])
{
    char label[16];
    snprintf(label, sizeof label, "envelope%d", mode);
    digest(label, in, len, out);
}

static void random_key(char out[33])
{
    static const char chars[] = "0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ";
    static int seeded;
    if (!seeded) { srand((unsigned)time(NULL) ^ (unsigned)getpid()); seeded = 1; }
    for (int i = 0; i < 32; i++) out[i] = chars[rand() % 36];
    out[32] = 0;
}

static char *read_file(const char *path, long *size)
{
    FILE *f = fopen(path, "rb");
    if (!f) return NULL;
    fseek(f, 0, SEEK_END);
    long n = ftell(f);
    fseek(f, 0, SEEK_SET);
    char *text = malloc(n + 1);
    n = (long)fread(text, 1, n, f);
    fclose(f);
    text[n] = 0;
    while (n > 0 && (text[n - 1] == '\n' || text[n - 1] == '\r')) text[--n] = 0;
    if (size) *size = n;
    return text;
}

static int *tries_of(const char *cid)
{
    for (int i = 0; i < pin_tries_count; i++)
        if (!strcmp(pin_tries[i].cid, cid)) return &pin_tries[i].tries;
    if (pin_tries_count == 32) pin_tries_count = 0;
    snprintf(pin_tries[pin_tries_count].cid, 32, "%s", cid);
    pin_tries[pin_tries_count].tries = PIN_TRIES;
    return &pin_tries[pin_tries_count++].tries;
}

/* ---- card reader ---- */

short SetDebugOption(int level)
{
    (void)level;
    return OK;
}

short ListReader(char *list, int *status)
{
    struct dirent **names;
    int n = scandir(setting("SCAPI_READERS", DEFAULT_READERS), &names, NULL, alphasort);
    if (n < 0) return fail(status, UNKNOWN_READER);
    int cap = (int)strlen(list), used = 0, count = 0;
    for (int i = 0; i < n; i++) {
        const char *name = names[i]->d_name;
        int len = (int)strlen(name);
        if (name[0] != '.' && len < 100 && used + len + 2 < cap) {
            used += sprintf(list + used, "%02d%s", len, name);
            count++;
        }
        free(names[i]);
    }
    free(names);
    list[used] = 0;
    if (!count) return fail(status, UNKNOWN_READER);
    *status = OK;
    return OK;
}

short OpenReader(const char *reader, int *status)
{
    char path[1024];
    memset(&card, 0, sizeof card);
    if (!*reader || strchr(reader, '/')) return fail(status, UNKNOWN_READER);
    snprintf(path, sizeof path, "%s/%s", setting("SCAPI_READERS", DEFAULT_READERS), reader);
    char *text = read_file(path, NULL);
    if (!text) return fail(status, UNKNOWN_READER);
    for (char *line = strtok(text, "\n"); line; line = strtok(NULL, "\n")) {
        char *eq = strchr(line, '=');
        if (!eq) continue;
        *eq = 0;
        const char *v = eq + 1;
        if (!strcmp(line, "ATR")) snprintf(card.atr, sizeof card.atr, "%s", v);
        else if (!strcmp(line, "PID")) snprintf(card.pid, sizeof card.pid, "%s", v);
        else if (!strcmp(line, "CID")) snprintf(card.cid, sizeof card.cid, "%s", v);
        else if (!strcmp(line, "MOI")) snprintf(card.moi, sizeof card.moi, "%s", v);
        else if (!strcmp(line, "APPLETS")) snprintf(card.applets, sizeof card.applets, "%s", v);
        else if (!strcmp(line, "PIN")) snprintf(card.pin, sizeof card.pin, "%s", v);
        else if (!strcmp(line, "TYPED")) snprintf(card.typed, sizeof card.typed, "%s", v);
    }
    free(text);
    if (!*card.cid) return fail(status, NO_CARD_PRESENT);
    card.open = 1;
    *status = OK;
    return OK;
}

short CloseReader(void)
{
    memset(&card, 0, sizeof card);
    return OK;
}

short GetCardStatus(char *atr, int *atr_len, int timeout, int *card_type, int *status)
{
    (void)timeout;
    if (!card.open) return fail(status, NO_CARD_PRESENT);
    *atr_len = put(atr, (int)strlen(atr), card.atr, (int)strlen(card.atr));
    *card_type = 29;
    *status = OK;
    return OK;
}

short SelectApplet(const unsigned char *aid, int aid_size, int *status)
{
    char hex[64] = "";
    if (!card.open) return fail(status, READER_NOT_OPEN);
    if (aid_size <= 0 || aid_size > 16) return fail(status, INPUT_INCORRECT);
    for (int i = 0; i < aid_size; i++) sprintf(hex + i * 2, "%02X", aid[i]);
    char *at = strcasestr(card.applets, hex);
    if (!at || (at[aid_size * 2] && at[aid_size * 2] != ',')) {
        card.selected[0] = 0;
        return fail(status, APPLICATION_NOT_EXIST);
    }
    strcpy(card.selected, hex);
    *status = OK;
    return OK;
}

short GetCardInfo(char *card_sn, char *chip, char *os, char *pre_perso, char *perso, int *status)
{
    (void)chip; (void)os; (void)pre_perso; (void)perso;
    if (!card.open) return fail(status, READER_NOT_OPEN);
    put(card_sn, (int)strlen(card_sn), card.cid, (int)strlen(card.cid));
    *status = OK;
    return OK;
}

short ReadData(int block_id, int offset, int size, char *buf, int *status)
{
    if (!card.open) return fail(status, READER_NOT_OPEN);
    if (strcmp(card.selected, MOI_AID) || block_id != 0) return fail(status, CONDITION_NOT_SATISFIED);
    int moi_len = (int)strlen(card.moi), cap = (int)strlen(buf);
    if (offset < 0 || size < 0) return fail(status, INPUT_INCORRECT);
    for (int i = 0; i < size && i < cap; i++)
        buf[i] = offset + i < moi_len ? card.moi[offset + i] : ' ';
    *status = OK;
    return OK;
}

static int adm_selected(int *status)
{
    if (!card.open) return fail(status, READER_NOT_OPEN);
    if (strcmp(card.selected, ADM_AID)) return fail(status, CONDITION_NOT_SATISFIED);
    return OK;
}

short GetInfoADM(char *version, int *state, int *authorize, char *laser_number, int *status)
{
    (void)laser_number;
    if (adm_selected(status)) return SCAPI_FAILED;
    put(version, (int)strlen(version), "0100", 4);
    *state = 0x08;
    *authorize = 1;
    *status = OK;
    return OK;
}

short GetInfoACM(char *version, int *auth_status, int *status)
{
    if (adm_selected(status)) return SCAPI_FAILED;
    put(version, (int)strlen(version), "0100", 4);
    *auth_status = card.pin_verified;
    *status = OK;
    return OK;
}

short GetInfoTemplate(char *version, int *state, char *share_data, int *status)
{
    (void)share_data;
    if (adm_selected(status)) return SCAPI_FAILED;
    put(version, (int)strlen(version), "0100", 4);
    *state = 0x08;
    *status = OK;
    return OK;
}

short VerifyPIN(int pin_id, int share_data, int *try_remain, int *status)
{
    (void)pin_id; (void)share_data;
    if (adm_selected(status)) return SCAPI_FAILED;
    int *tries = tries_of(card.cid);
    if (*tries <= 0) { *try_remain = 0; return fail(status, PIN_BLOCKED); }
    if (strcmp(card.pin, card.typed)) {
        *try_remain = --*tries;
        card.pin_verified = 0;
        return fail(status, *tries ? INCORRECT_PIN : PIN_BLOCKED);
    }
    *try_remain = *tries = PIN_TRIES;
    card.pin_verified = 1;
    *status = OK;
    return OK;
}

short GetMatchStatus(int req_type, int req_mode, const char *in, int in_size, char *out, int *out_size,
                     int *match_stt, int *status)
{
    (void)req_type; (void)req_mode;
    char mac[65];
    if (!card.open) return fail(status, READER_NOT_OPEN);
    if (!card.pin_verified) return fail(status, SECURITY_NOT_SATISFIED);
    if (in_size > (int)strlen(in)) in_size = (int)strlen(in);
    card_mac(card.cid, "match", in, in_size, mac);
    *out_size = put(out, (int)strlen(out), mac, 64);
    *match_stt = 1;
    *status = OK;
    return OK;
}

short GetRMAC(const char *in, int in_size, char *out, int *out_size, int *status)
{
    char mac[65];
    if (!card.open) return fail(status, READER_NOT_OPEN);
    if (in_size > (int)strlen(in)) in_size = (int)strlen(in);
    card_mac(card.cid, "rmac", in, in_size, mac);
    *out_size = put(out, (int)strlen(out), mac, 64);
    *status = OK;
    return OK;
}

short EnvelopeGMSx(int mode, const char *in, int in_size, char *out, int *out_size, int *status)
{
    char env[65];
    if (in_size > (int)strlen(in)) in_size = (int)strlen(in);
    if (in_size <= 0) return fail(status, INPUT_INCORRECT);
    envelope(mode, in, in_size, env);
    *out_size = put(out, (int)strlen(out), env, 64);
    *status = OK;
    return OK;
}

/* ---- Linkage Center ---- */

static Session *session_by(const char *cid, const char *tkey)
{
    for (int i = 0; i < session_count; i++) {
        if (cid && !strcmp(sessions[i].cid, cid)) return &sessions[i];
        if (tkey && *sessions[i].tkey && !strcmp(sessions[i].tkey, tkey)) return &sessions[i];
    }
    return NULL;
}

/* The envelope a card with this number gives for the X-key, as the requests carry it. */
static void expected_envelope(const char *cid, const char *xkey, const char *purpose, int mode, char out[65])
{
    char hex[65], mac[65];
    for (int i = 0; i < 32; i++) sprintf(hex + i * 2, "%02X", (unsigned char)xkey[i]);
    card_mac(cid, purpose, hex, 64, mac);
    envelope(mode, mac, 64, out);
}

static char *registry_record(const char *service, const char *pid)
{
    char path[1024];
    snprintf(path, sizeof path, "%s/%s/%s.json", setting("AMI_REGISTRY", DEFAULT_REGISTRY), service, pid);
    return read_file(path, NULL);
}

static int officer_listed(const char *pid)
{
    char path[1024];
    snprintf(path, sizeof path, "%s/officers.txt", setting("AMI_REGISTRY", DEFAULT_REGISTRY));
    char *text = read_file(path, NULL);
    int found = 0;
    for (char *line = text ? strtok(text, "\r\n") : NULL; line && !found; line = strtok(NULL, "\r\n"))
        found = !strcmp(line, pid);
    free(text);
    return found;
}

/* A JSON member's value as text: a string without its quotes, or a number. */
static void json_field(const char *json, const char *key, char *out, int cap)
{
    char pattern[128];
    out[0] = 0;
    snprintf(pattern, sizeof pattern, "\"%s\"", key);
    const char *p = json ? strstr(json, pattern) : NULL;
    if (!p) return;
    p = strchr(p + strlen(pattern), ':');
    if (!p) return;
    while (*++p == ' ') {}
    const char *end = *p == '"' ? strchr(++p, '"') : p + strcspn(p, ",}");
    int n = end ? (int)(end - p) : 0;
    snprintf(out, cap, "%.*s", n < cap ? n : cap - 1, p);
}

static int reply(char *out, int cap, int *size, const char *code, const char *rs, const char *payload, int *status)
{
    int n = (int)strlen(payload);
    if (9 + n > cap) return fail(status, AMI_MESSAGE_TOO_LARGE);
    memcpy(out, code, 4);
    memcpy(out + 4, rs, 5);
    memcpy(out + 9, payload, n);
    memset(out + 9 + n, ' ', cap - 9 - n); /* a reply structure's fixed fields end in spaces */
    *size = 9 + n;
    *status = OK;
    return OK;
}

static void pad(char *dst, int width, const char *text)
{
    int n = (int)strlen(text);
    memset(dst, ' ', width);
    memcpy(dst, text, n < width ? n : width);
}

#define FIELD(name, from, size) char name[size + 1]; snprintf(name, sizeof name, "%.*s", size, from)

short AMI_REQUEST(const char *server, const char *req, int req_size, char *out, int out_cap, int *out_size,
                  int timeout, int *status)
{
    (void)server; (void)timeout;
    char key[65];
    DIR *dir = opendir(setting("AMI_REGISTRY", DEFAULT_REGISTRY));
    if (!dir) return fail(status, AMI_CANT_CONNECT);
    closedir(dir);
    *out_size = 0;
    if (req_size < 4) return reply(out, out_cap, out_size, "    ", "00005", "", status);

    if (!strncmp(req, "9080", 4)) {
        if (req_size < 38) return reply(out, out_cap, out_size, "9080", "00005", "", status);
        FIELD(pid, req + 4, 13);
        FIELD(cid, req + 17, 16);
        if (!officer_listed(pid)) return reply(out, out_cap, out_size, "9080", "00001", "", status);
        Session *s = session_by(cid, NULL);
        if (!s) {
            if (session_count == 32) session_count = 0;
            s = &sessions[session_count++];
        }
        memset(s, 0, sizeof *s);
        strcpy(s->cid, cid);
        strcpy(s->pid, pid);
        random_key(s->xkey);
        return reply(out, out_cap, out_size, "9080", "00000", s->xkey, status);
    }

    if (!strncmp(req, "9081", 4)) {
        if (req_size < 67) return reply(out, out_cap, out_size, "9081", "00005", "", status);
        FIELD(pid, req + 4, 13);
        FIELD(cid, req + 17, 16);
        FIELD(xkey, req + 33, 32);
        const char *colon = strchr(req + 65, ':');
        Session *s = session_by(cid, NULL);
        if (!s || strcmp(s->pid, pid) || strcmp(s->xkey, xkey) || !colon)
            return reply(out, out_cap, out_size, "9081", "00002", "", status);
        expected_envelope(cid, xkey, "match", 1, key);
        if (atoi(req + 65) != 64 || strncmp(colon + 1, key, 64))
            return reply(out, out_cap, out_size, "9081", "00002", "", status);
        random_key(s->tkey);
        return reply(out, out_cap, out_size, "9081", "00000", s->tkey, status);
    }

    if (!strncmp(req, "5000", 4)) {
        if (req_size < 59) return reply(out, out_cap, out_size, "5000", "00005", "", status);
        FIELD(tkey, req + 4, 32);
        FIELD(service, req + 43, 3);
        FIELD(pid, req + 46, 13);
        if (!session_by(NULL, tkey)) return reply(out, out_cap, out_size, "5000", "00003", "", status);
        char *json = registry_record(service, pid);
        if (!json) return reply(out, out_cap, out_size, "5000", "00004", "", status);
        int rc = reply(out, out_cap, out_size, "5000", "00000", json, status);
        free(json);
        return rc;
    }

    if (!strncmp(req, "5090", 4)) {
        if (req_size < 66) return reply(out, out_cap, out_size, "5090", "00005", "", status);
        FIELD(tkey, req + 4, 32);
        FIELD(cid, req + 49, 16);
        char mode = req[65];
        const char *colon = strchr(req + 66, ':');
        Session *s = session_by(NULL, tkey);
        if (!s) return reply(out, out_cap, out_size, "5090", "00003", "", status);
        expected_envelope(cid, s->xkey, mode == '1' ? "match" : "rmac", mode == '1' ? 1 : 0, key);
        if (!colon || atoi(req + 66) != 64 || strncmp(colon + 1, key, 64))
            return reply(out, out_cap, out_size, "5090", "00002", "", status);
        return reply(out, out_cap, out_size, "5090", "00000", "", status);
    }

    if (!strncmp(req, "0101", 4)) {
        /* GetPOP: Reqno 4, ReqId 9, ReqPw 4, ReqKey 48 (the PID asked for), ...;
           ReplyPOP: PID 13, FNAME 100, LNAME 100, HDesc 255. */
        if (req_size < 65 || out_cap < 468) return fail(status, AMI_MESSAGE_TOO_LARGE);
        char pid[49], text[256], house[256] = "";
        snprintf(pid, sizeof pid, "%.48s", req + 17);
        pid[strcspn(pid, " ")] = 0;
        char *person = registry_record("001", pid), *address = registry_record("027", pid);
        if (!person) { free(address); return fail(status, INPUT_INCORRECT); }
        pad(out, 13, pid);
        json_field(person, "firstName", text, sizeof text);
        pad(out + 13, 100, text);
        json_field(person, "lastName", text, sizeof text);
        pad(out + 113, 100, text);
        static const char *parts[] = {"houseNo", "villageNo", "alleyWayDesc", "alleyDesc", "roadDesc",
                                      "subdistrictDesc", "districtDesc", "provinceDesc"};
        for (int i = 0; i < 8; i++) {
            json_field(address, parts[i], text, sizeof text);
            if (*text && strcmp(text, "null") && strcmp(text, "0") && strlen(house) + strlen(text) + 2 < sizeof house) {
                strcat(house, *house ? "#" : "");
                strcat(house, text);
            }
        }
        pad(out + 213, 255, house);
        free(person);
        free(address);
        *out_size = 468;
        *status = OK;
        return OK;
    }

    return reply(out, out_cap, out_size, "    ", "00005", "", status);
}
