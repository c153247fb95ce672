/*
 * Stand-in for the SMS modem (GSM modem device) and its vendor library sms.dll,
 * for local runs and tests. There is no modem: messages go to and come from
 * plain text files. The CopyRight argument is not checked.
 *
 * Build (Mono loads it for Lib "sms.dll" from the exe's folder as libsms.so):
 *   gcc -shared -fPIC -o <outdir>/libsms.so stubs/sms.c
 *
 * Settings (environment variables, read at every call):
 *   SMS_STUB_PORT  the one COM port number the modem answers on (default 3)
 *   SMS_STUB_DIR   folder holding the files below (default: current directory)
 *
 * Files (UTF-8 text, one message per line):
 *   sms_sent.txt   Sms_Send appends  number<TAB>text<LF>
 *                  (CR/LF inside the text are written as spaces)
 *   sms_inbox.txt  read by Sms_Receive, edited by Sms_Delete; lines are
 *                  index|number|time|content  (content is the rest of the line)
 *
 * Output buffers (Mobile_Type, Sms_Text of Sms_Receive) are char* buffers:
 * SmsGateway.vb declares them ByRef ... As String marshaled as VBByRefStr, and
 * the caller passes a string of spaces, e.g. Space(64). The result is written at its start and the rest is
 * filled with spaces; nothing is written past strlen(buffer). Read it with Trim.
 */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

static int connected = 0;

static int stub_port(void)
{
    const char *s = getenv("SMS_STUB_PORT");
    if (s == NULL || *s == '\0')
        return 3;
    return atoi(s);
}

static void stub_path(char *out, size_t size, const char *name)
{
    const char *dir = getenv("SMS_STUB_DIR");
    if (dir == NULL || *dir == '\0')
        dir = ".";
    snprintf(out, size, "%s/%s", dir, name);
}

/* Put text at the start of buf, then spaces up to strlen(buf). */
static void put_text(char *buf, const char *text, size_t len)
{
    size_t cap;
    if (buf == NULL)
        return;
    cap = strlen(buf);
    if (len > cap)
        len = cap;
    memcpy(buf, text, len);
    memset(buf + len, ' ', cap - len);
}

/* Read the whole file into a NUL-terminated buffer; NULL if missing. */
static char *read_all(const char *path)
{
    FILE *f = fopen(path, "rb");
    char *data = NULL;
    size_t len = 0, cap = 0, n;
    if (f == NULL)
        return NULL;
    do {
        if (cap - len < 4096) {
            char *p = realloc(data, cap + 8192);
            if (p == NULL) {
                free(data);
                fclose(f);
                return NULL;
            }
            data = p;
            cap += 8192;
        }
        n = fread(data + len, 1, cap - len - 1, f);
        len += n;
    } while (n > 0);
    fclose(f);
    data[len] = '\0';
    return data;
}

/* Next line of *pos (CR/LF removed, in place); NULL at the end. */
static char *next_line(char **pos)
{
    char *line = *pos, *end;
    if (line == NULL || *line == '\0')
        return NULL;
    end = strchr(line, '\n');
    if (end != NULL) {
        *end = '\0';
        *pos = end + 1;
    } else {
        *pos = line + strlen(line);
    }
    end = line + strlen(line);
    if (end > line && end[-1] == '\r')
        end[-1] = '\0';
    return line;
}

int Sms_Connection(const char *CopyRight, short Com_Port, short Com_BaudRate,
                   char *Mobile_Type, char *CopyRightToCOM)
{
    static const char type[] = "STUB-GSM";
    (void)CopyRight;
    (void)Com_BaudRate;
    (void)CopyRightToCOM;
    if (Com_Port != stub_port()) {
        connected = 0;
        return 0;
    }
    connected = 1;
    put_text(Mobile_Type, type, strlen(type));
    return 1;
}

int Sms_Send(const char *Sms_TelNum, const char *Sms_Text)
{
    char path[4096];
    const char *p;
    FILE *f;
    if (!connected)
        return 0;
    stub_path(path, sizeof path, "sms_sent.txt");
    f = fopen(path, "ab");
    if (f == NULL)
        return 0;
    fputs(Sms_TelNum ? Sms_TelNum : "", f);
    fputc('\t', f);
    for (p = Sms_Text ? Sms_Text : ""; *p; p++)
        fputc((*p == '\r' || *p == '\n') ? ' ' : *p, f);
    fputc('\n', f);
    if (fclose(f) != 0)
        return 0;
    return 2;
}

int Sms_Receive(const char *Sms_Type, char *Sms_Text)
{
    char path[4096];
    char *data, *pos, *line, *out;
    size_t cap, used = 0, n;
    int found = 0;
    (void)Sms_Type; /* the stand-in keeps no read/unread state */
    if (!connected)
        return 0;
    stub_path(path, sizeof path, "sms_inbox.txt");
    data = read_all(path);
    if (data == NULL)
        return -1;
    cap = Sms_Text ? strlen(Sms_Text) : 0;
    out = malloc(cap + 1);
    if (out == NULL) {
        free(data);
        return 0;
    }
    pos = data;
    while ((line = next_line(&pos)) != NULL) {
        if (*line == '\0')
            continue;
        found = 1;
        n = strlen(line) + (used > 0 ? 1 : 0);
        if (used + n > cap)
            break; /* only whole lines */
        if (used > 0)
            out[used++] = '\n';
        memcpy(out + used, line, strlen(line));
        used += strlen(line);
    }
    if (found)
        put_text(Sms_Text, out, used);
    free(out);
    free(data);
    return found ? 1 : -1;
}

int Sms_Delete(const char *Sms_Index)
{
    char path[4096];
    char *data, *pos, *line, *bar, *keep;
    size_t idxlen, used = 0;
    int removed = 0;
    FILE *f;
    if (!connected || Sms_Index == NULL)
        return 0;
    stub_path(path, sizeof path, "sms_inbox.txt");
    data = read_all(path);
    if (data == NULL)
        return 0;
    keep = malloc(strlen(data) + 2);
    if (keep == NULL) {
        free(data);
        return 0;
    }
    /* keep every line but the first one whose index field matches */
    pos = data;
    while ((line = next_line(&pos)) != NULL) {
        bar = strchr(line, '|');
        idxlen = bar ? (size_t)(bar - line) : strlen(line);
        if (!removed && idxlen == strlen(Sms_Index)
            && strncmp(line, Sms_Index, idxlen) == 0) {
            removed = 1;
            continue;
        }
        memcpy(keep + used, line, strlen(line));
        used += strlen(line);
        keep[used++] = '\n';
    }
    free(data);
    if (removed) {
        f = fopen(path, "wb");
        if (f == NULL || fwrite(keep, 1, used, f) != used)
            removed = 0;
        if (f != NULL && fclose(f) != 0)
            removed = 0;
    }
    free(keep);
    return removed;
}

int Sms_AutoFlag(void)
{
    return 0;
}

int Sms_NewFlag(void)
{
    return 1;
}

int Sms_Disconnection(void)
{
    connected = 0;
    return 1;
}
