/*
 * unlha32.c - native stand-in for the Windows LZH archiver DLL Unlha32.dll, for running
 * 001_NorrotoSsSmartcat under Mono on Linux (callers: src/Utility/Unlha32Utility.vb,
 * GetInfoUtility.wkFolderArc). Built as libunlha32.so; Mono finds it through the dllmap in the
 * program's .exe.config (001_NorrotoSsSmartcat/src/App.config).
 *
 * Exports what the program declares:
 *   unsigned short UnlhaGetVersion(void)  version of this stand-in (100 = 1.00)
 *   int UnlhaGetRunning(void)             1 while an Unlha call is in progress, else 0
 *   int Unlha(int hwnd, const char *cmdLine, char *output, int size)
 *
 * Unlha understands the command the program sends:  a "<archive>.lzh" -x -r "<folder>\"
 *   a          add files to the archive (the only command)
 *   -r...      recurse into subfolders (without it only the folder's plain files are taken)
 *   -x...      keep relative paths (jlha always does); other switches are ignored
 *   "<dir>\"   base folder (a path ending in "\" or "/"); further names are files or
 *              patterns inside it, "*" or "*.*" or none = everything in it
 * Windows "\" in paths becomes "/". The archive is made by Debian's jlha (jlha-utils):
 * `jlha a <archive> <entries>` run inside the base folder, with names stored in Shift_JIS
 * (JAVA_TOOL_OPTIONS=-Dlha.encoding=MS932) as Unlha32 stores them.
 * jlha exits 0 even when it fails, so success also needs an archive that holds something and
 * no error line ("LHa: ...", "SEVERE: ...", "Exception in thread ...") in jlha's output.
 * Returns 0 on success; 1 bad command line, 2 base folder unreadable or empty,
 * 3 jlha could not be started, 4 jlha failed. jlha's output goes into output (up to size-1
 * bytes) when size > 0; otherwise its error lines go to stderr.
 */
#define _GNU_SOURCE
#include <dirent.h>
#include <errno.h>
#include <limits.h>
#include <spawn.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <sys/stat.h>
#include <sys/wait.h>
#include <unistd.h>

extern char **environ;

static volatile int running;

unsigned short UnlhaGetVersion(void) { return 100; }

int UnlhaGetRunning(void) { return running; }

/* next token of the command line: "quoted" (no escapes) or up to white space; NULL at end */
static char *next_token(const char **p)
{
    const char *s = *p, *e;
    while (*s == ' ' || *s == '\t') s++;
    if (!*s) return NULL;
    if (*s == '"') {
        e = strchr(++s, '"');
        if (!e) e = s + strlen(s);
        *p = *e ? e + 1 : e;
    } else {
        e = s + strcspn(s, " \t");
        *p = e;
    }
    char *t = strndup(s, e - s);
    for (char *c = t; *c; c++)
        if (*c == '\\') *c = '/';
    return t;
}

static int skip_dots(const struct dirent *d)
{
    return strcmp(d->d_name, ".") && strcmp(d->d_name, "..");
}

static int is_error_line(const char *l)
{
    return !strncmp(l, "LHa: ", 5) || !strncmp(l, "SEVERE:", 7) ||
           !strncmp(l, "Exception in thread", 19);
}

static long file_size(const char *path)
{
    struct stat st;
    return stat(path, &st) == 0 ? (long)st.st_size : -1;
}

int Unlha(int hwnd, const char *cmdLine, char *output, int size)
{
    (void)hwnd;
    char *tok, *cmd = NULL, *arc = NULL, *base = NULL;
    char **names = NULL, **argv = NULL, **envp = NULL, *jtoent = NULL;
    struct dirent **ents = NULL;
    int nnames = 0, nents = 0, recurse = 0, rc = 1, n = 0, fds[2] = {-1, -1};
    char arcabs[PATH_MAX], basereal[PATH_MAX], cwd[PATH_MAX];
    const char *p = cmdLine ? cmdLine : "";

    running = 1;
    if (output && size > 0) output[0] = '\0';

    /* parse */
    while ((tok = next_token(&p))) {
        size_t len = strlen(tok);
        if (tok[0] == '-') {
            if (tok[1] == 'r' || tok[1] == 'R') recurse = 1;
            free(tok);
        } else if (!cmd) {
            cmd = tok;
        } else if (!arc) {
            arc = tok;
        } else if (!base && len > 0 && tok[len - 1] == '/') {
            base = tok;
        } else {
            names = realloc(names, (nnames + 1) * sizeof *names);
            names[nnames++] = tok;
        }
    }
    if (!cmd || strcasecmp(cmd, "a") || !arc || !getcwd(cwd, sizeof cwd)) goto done;
    if ((size_t)snprintf(arcabs, sizeof arcabs, "%s%s%s", arc[0] == '/' ? "" : cwd,
                         arc[0] == '/' ? "" : "/", arc) >= sizeof arcabs) goto done;

    /* entries: the names given, else everything in the base folder (not the archive itself) */
    rc = 2;
    if (!realpath(base ? base : ".", basereal)) goto done;
    if (nnames == 1 && (!strcmp(names[0], "*") || !strcmp(names[0], "*.*"))) {
        free(names[0]);
        nnames = 0;
    }
    argv = calloc(4 + nnames, sizeof *argv);
    argv[n++] = "jlha";
    argv[n++] = "a";
    argv[n++] = arcabs;
    if (nnames) {
        for (int i = 0; i < nnames; i++) argv[n++] = names[i];
    } else {
        nents = scandir(basereal, &ents, skip_dots, alphasort);
        if (nents < 0) goto done;
        argv = realloc(argv, (4 + nents) * sizeof *argv);
        for (int i = 0; i < nents; i++) {
            char full[PATH_MAX];
            struct stat st;
            if ((size_t)snprintf(full, sizeof full, "%s/%s", basereal, ents[i]->d_name)
                    >= sizeof full || !strcmp(full, arcabs) || stat(full, &st) != 0) continue;
            if (!recurse && !S_ISREG(st.st_mode)) continue;
            argv[n++] = ents[i]->d_name;
        }
    }
    argv[n] = NULL;
    if (n == 3) goto done;                  /* nothing to archive */

    /* environment: JAVA_TOOL_OPTIONS gains -Dlha.encoding=MS932 */
    int ne = 0;
    while (environ[ne]) ne++;
    envp = calloc(ne + 2, sizeof *envp);
    const char *jto = getenv("JAVA_TOOL_OPTIONS");
    if (asprintf(&jtoent, "JAVA_TOOL_OPTIONS=%s%s-Dlha.encoding=MS932",
                 jto ? jto : "", jto ? " " : "") < 0) goto done;
    int k = 0;
    for (int i = 0; i < ne; i++)
        if (strncmp(environ[i], "JAVA_TOOL_OPTIONS=", 18)) envp[k++] = environ[i];
    envp[k++] = jtoent;
    envp[k] = NULL;

    /* run jlha inside the base folder, stdout and stderr into a pipe */
    rc = 3;
    posix_spawn_file_actions_t fa;
    pid_t pid;
    if (pipe(fds) != 0) goto done;
    posix_spawn_file_actions_init(&fa);
    posix_spawn_file_actions_addchdir_np(&fa, basereal);
    posix_spawn_file_actions_adddup2(&fa, fds[1], 1);
    posix_spawn_file_actions_adddup2(&fa, fds[1], 2);
    posix_spawn_file_actions_addclose(&fa, fds[0]);
    posix_spawn_file_actions_addclose(&fa, fds[1]);
    int se = posix_spawnp(&pid, "jlha", &fa, NULL, argv, envp);
    posix_spawn_file_actions_destroy(&fa);
    close(fds[1]);
    if (se != 0) {
        close(fds[0]);
        goto done;
    }

    FILE *in = fdopen(fds[0], "r");
    char *line = NULL;
    size_t cap = 0, used = 0;
    int failed = 0;
    while (getline(&line, &cap, in) > 0) {
        if (!strncmp(line, "Picked up JAVA_TOOL_OPTIONS", 27)) continue;
        if (is_error_line(line)) {
            failed = 1;
            if (!(output && size > 0)) fputs(line, stderr);
        }
        if (output && size > 0 && used + 1 < (size_t)size) {
            size_t l = strlen(line), room = size - 1 - used;
            memcpy(output + used, line, l < room ? l : room);
            used += l < room ? l : room;
            output[used] = '\0';
        }
    }
    free(line);
    fclose(in);

    int status = 0;
    while (waitpid(pid, &status, 0) < 0 && errno == EINTR) {}
    long after = file_size(arcabs);
    rc = (!failed && WIFEXITED(status) && WEXITSTATUS(status) == 0 && after > 1) ? 0 : 4;

done:
    free(jtoent);
    free(envp);
    free(argv);
    for (int i = 0; i < nents; i++) free(ents[i]);
    free(ents);
    for (int i = 0; i < nnames; i++) free(names[i]);
    free(names);
    free(cmd);
    free(arc);
    free(base);
    running = 0;
    return rc;
}
