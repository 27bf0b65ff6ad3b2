/*
 * Stand-in for the Windows archiver DLLs UNLHA32.DLL, UNZIP32.DLL, 7-ZIP32.DLL and UNRAR32.DLL,
 * built over libarchive. Only the calls that Arc.vb makes for reading are here: GetVersion,
 * OpenArchive, CloseArchive, FindFirst, FindNext, the ExtractMem of UNLHA32 and UNZIP32, and the
 * command entries of 7-ZIP32 ("SevenZip") and UNRAR32 ("Unrar") that extract one entry to a folder.
 * Paths may use "\" or "/"; names match without regard to case, "?" and "*" as wildcards.
 */
#include <archive.h>
#include <archive_entry.h>
#include <ctype.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/stat.h>

#define FNAME_MAX32 512
#define MAX_HANDLES 64

typedef struct {
    uint32_t dwOriginalSize;
    uint32_t dwCompressedSize;
    uint32_t dwCRC;
    uint32_t uFlag;
    uint32_t uOSType;
    uint16_t wRatio;
    uint16_t wDate;
    uint16_t wTime;
    char szFileName[FNAME_MAX32 + 1];
    char dummy1[3];
    char szAttribute[8];
    char szMode[8];
} INDIVIDUALINFO;

typedef struct {
    int used;
    int count;
    int cursor;
    char wild[FNAME_MAX32 + 1];
    char **names;
    uint32_t *sizes;
    uint32_t *packed;
} ARCLIST;

static ARCLIST lists[MAX_HANDLES];

static void to_slash(char *s)
{
    for (; *s; s++)
        if (*s == '\\') *s = '/';
}

/* "?" stands for any one character and "*" for any run; "*.*" matches every name. */
static int match(const char *pat, const char *name)
{
    if (strcmp(pat, "*.*") == 0) return 1;
    for (; *pat; pat++, name++) {
        if (*pat == '*') {
            for (const char *n = name;; n++) {
                if (match(pat + 1, n)) return 1;
                if (!*n) return 0;
            }
        }
        if (!*name) return 0;
        if (*pat != '?' && *pat != *name && tolower((unsigned char)*pat) != tolower((unsigned char)*name)) return 0;
    }
    return *name == 0;
}

static struct archive *open_reader(const char *file)
{
    char path[4096];
    snprintf(path, sizeof path, "%s", file);
    to_slash(path);
    struct archive *a = archive_read_new();
    archive_read_support_filter_all(a);
    archive_read_support_format_all(a);
    if (archive_read_open_filename(a, path, 10240) != ARCHIVE_OK) {
        archive_read_free(a);
        return NULL;
    }
    return a;
}

static const char *entry_name(struct archive_entry *e)
{
    const char *n = archive_entry_pathname_utf8(e);
    return n ? n : archive_entry_pathname(e);
}

/* Splits a command line into its words: quotes group, and a quote ends a word even after "\". */
static int split_words(const char *cmd, char words[][4096], int max)
{
    int n = 0;
    while (*cmd && n < max) {
        while (*cmd == ' ') cmd++;
        if (!*cmd) break;
        int len = 0, quoted = 0;
        while (*cmd && (quoted || *cmd != ' ')) {
            if (*cmd == '"') quoted = !quoted;
            else if (len < 4095) words[n][len++] = *cmd;
            cmd++;
        }
        words[n++][len] = 0;
    }
    return n;
}

/* Collects the words that are not switches: the archive, then the rest (folder, entry). */
static int command_args(const char *cmd, char args[][4096], int max)
{
    char words[8][4096];
    int n = split_words(cmd, words, 8), k = 0;
    for (int i = 0; i < n && k < max; i++) {
        if (words[i][0] == '-' || (k == 0 && strcmp(words[i], "x") == 0)) continue;
        strcpy(args[k++], words[i]);
    }
    for (int i = 0; i < k; i++) to_slash(args[i]);
    return k;
}

/* Positions the reader at the first entry matching pattern; returns NULL when there is none. */
static struct archive *seek_entry(const char *arc, const char *pattern, struct archive_entry **e)
{
    struct archive *a = open_reader(arc);
    if (!a) return NULL;
    while (archive_read_next_header(a, e) == ARCHIVE_OK) {
        char name[4096];
        snprintf(name, sizeof name, "%s", entry_name(*e));
        to_slash(name);
        if (archive_entry_filetype(*e) == AE_IFREG && match(pattern, name)) return a;
    }
    archive_read_free(a);
    return NULL;
}

static short get_version(void)
{
    return (short)(archive_version_number() / 1000);
}

static intptr_t open_archive(const char *file)
{
    int h;
    for (h = 0; h < MAX_HANDLES && lists[h].used; h++) {}
    if (h == MAX_HANDLES) return 0;
    struct archive *a = open_reader(file);
    if (!a) return 0;
    ARCLIST *l = &lists[h];
    memset(l, 0, sizeof *l);
    struct archive_entry *e;
    int r;
    while ((r = archive_read_next_header(a, &e)) == ARCHIVE_OK) {
        if (archive_entry_filetype(e) != AE_IFREG) continue;
        la_int64_t before = archive_filter_bytes(a, -1);
        l->names = realloc(l->names, (l->count + 1) * sizeof(char *));
        l->sizes = realloc(l->sizes, (l->count + 1) * sizeof(uint32_t));
        l->packed = realloc(l->packed, (l->count + 1) * sizeof(uint32_t));
        l->names[l->count] = strdup(entry_name(e));
        l->sizes[l->count] = (uint32_t)archive_entry_size(e);
        archive_read_data_skip(a);
        l->packed[l->count] = (uint32_t)(archive_filter_bytes(a, -1) - before);
        l->count++;
    }
    archive_read_free(a);
    if (r != ARCHIVE_EOF && l->count == 0) {
        free(l->names);
        free(l->sizes);
        free(l->packed);
        return 0;
    }
    l->used = 1;
    return h + 1;
}

static ARCLIST *get_list(int harc)
{
    if (harc < 1 || harc > MAX_HANDLES || !lists[harc - 1].used) return NULL;
    return &lists[harc - 1];
}

static int close_archive(int harc)
{
    ARCLIST *l = get_list(harc);
    if (!l) return -1;
    for (int i = 0; i < l->count; i++) free(l->names[i]);
    free(l->names);
    free(l->sizes);
    free(l->packed);
    memset(l, 0, sizeof *l);
    return 0;
}

static unsigned short find_next(int harc, INDIVIDUALINFO *info)
{
    ARCLIST *l = get_list(harc);
    if (!l) return 1;
    while (l->cursor < l->count) {
        int i = l->cursor++;
        if (!match(l->wild, l->names[i])) continue;
        memset(info, 0, sizeof *info);
        snprintf(info->szFileName, sizeof info->szFileName, "%s", l->names[i]);
        info->dwOriginalSize = l->sizes[i];
        info->dwCompressedSize = l->packed[i];
        return 0;
    }
    return 1;
}

static unsigned short find_first(int harc, const char *wild, INDIVIDUALINFO *info)
{
    ARCLIST *l = get_list(harc);
    if (!l) return 1;
    snprintf(l->wild, sizeof l->wild, "%s", wild);
    to_slash(l->wild);
    l->cursor = 0;
    return find_next(harc, info);
}

/* Command line: switches, "archive" "entry". The entry's bytes go into buf, at most size; the
 * entry's time, its attribute (1, read-only, when no one may write it) and the bytes written go
 * to the pointers that are not NULL. */
static int extract_mem(const char *cmd, unsigned char *buf, uint32_t size, uint32_t *time, uint16_t *attr, uint32_t *written)
{
    char args[2][4096];
    if (command_args(cmd, args, 2) < 2) return 1;
    struct archive_entry *e;
    struct archive *a = seek_entry(args[0], args[1], &e);
    if (!a) return 1;
    la_ssize_t total = 0, got;
    while ((uint32_t)total < size && (got = archive_read_data(a, buf + total, size - total)) > 0) total += got;
    if (time) *time = (uint32_t)archive_entry_mtime(e);
    if (attr) *attr = (archive_entry_perm(e) & 0222) ? 0 : 1;
    if (written) *written = (uint32_t)total;
    archive_read_free(a);
    return total < 0 ? 1 : 0;
}

/* Command line: command and switches, "archive" "folder\" "entry". The entry lands in the folder
 * under its inner path. */
static int extract_to_folder(const char *cmd)
{
    char args[3][4096];
    if (command_args(cmd, args, 3) < 3) return 1;
    struct archive_entry *e;
    struct archive *a = seek_entry(args[0], args[2], &e);
    if (!a) return 1;
    char out[8192];
    snprintf(out, sizeof out, "%s/%s", args[1], entry_name(e));
    to_slash(out);
    for (char *p = out + 1; *p; p++) {
        if (*p != '/') continue;
        *p = 0;
        mkdir(out, 0755);
        *p = '/';
    }
    FILE *f = fopen(out, "wb");
    int rc = 1;
    if (f) {
        rc = archive_read_data_into_fd(a, fileno(f)) == ARCHIVE_OK ? 0 : 1;
        fclose(f);
    }
    archive_read_free(a);
    return rc;
}

#define ARCHIVER(P)                                                                                  \
    short P##GetVersion(void) { return get_version(); }                                              \
    intptr_t P##OpenArchive(void *hwnd, const char *file, uint32_t mode) { return open_archive(file); } \
    int P##CloseArchive(int harc) { return close_archive(harc); }                                    \
    unsigned short P##FindFirst(int harc, const char *wild, INDIVIDUALINFO *info) { return find_first(harc, wild, info); } \
    unsigned short P##FindNext(int harc, INDIVIDUALINFO *info) { return find_next(harc, info); }

ARCHIVER(Unlha)
ARCHIVER(UnZip)
ARCHIVER(SevenZip)
ARCHIVER(Unrar)

int UnlhaExtractMem(void *hwnd, const char *cmd, unsigned char *buf, uint32_t size, uint32_t *time, uint16_t *attr, uint32_t *written)
{
    return extract_mem(cmd, buf, size, time, attr, written);
}

int UnZipExtractMem(void *hwnd, const char *cmd, unsigned char *buf, uint32_t size, uint32_t *time, uint16_t *attr, uint32_t *written)
{
    return extract_mem(cmd, buf, size, time, attr, written);
}

int SevenZip(void *hwnd, const char *cmd, char *output, int size)
{
    return extract_to_folder(cmd);
}

int Unrar(void *hwnd, const char *cmd, char *output, int size)
{
    return extract_to_folder(cmd);
}
