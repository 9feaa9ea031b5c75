/* Stand-in for the ShellExecute call of the Windows shell (shell32.dll), for Mono on Linux.
 * Mono's dllmap (bravovel.globals.shared.dll.config) puts this library in shell32's place.
 * "open" (or no verb) starts the desktop's opener on the file: the program named in
 * SHELLEXECUTE_OPENER, else xdg-open. "print" copies the file into the spool folder that
 * stands in for the printer: SHELLEXECUTE_SPOOL, else <temp folder>/print-spool.
 * Returns a value above 32 on success, as the Windows call does; 2 for a missing file,
 * 31 for an unknown verb, 5 when the program or the spool copy fails. */
#include <fcntl.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <sys/stat.h>
#include <sys/wait.h>
#include <unistd.h>

static const char *env_or(const char *name, const char *fallback) {
    const char *v = getenv(name);
    return v && *v ? v : fallback;
}

static int start_opener(const char *file, const char *params, const char *dir) {
    const char *opener = env_or("SHELLEXECUTE_OPENER", "xdg-open");
    struct stat st;
    int status;
    pid_t pid = fork();
    if (pid < 0) return 5;
    if (pid == 0) {
        /* the grandchild runs the opener, so nobody has to wait for it */
        if (fork() != 0) _exit(0);
        if (dir && stat(dir, &st) == 0 && S_ISDIR(st.st_mode)) chdir(dir);
        if (params && *params) execlp(opener, opener, file, params, (char *)NULL);
        else execlp(opener, opener, file, (char *)NULL);
        _exit(127);
    }
    waitpid(pid, &status, 0);
    return 42;
}

static int spool(const char *file) {
    char target[4096], buf[65536];
    const char *spooldir = getenv("SHELLEXECUTE_SPOOL");
    const char *base = strrchr(file, '/');
    ssize_t n;
    int in, out, result = 42;
    if (spooldir && *spooldir) snprintf(target, sizeof target, "%s", spooldir);
    else snprintf(target, sizeof target, "%s/print-spool", env_or("TMPDIR", "/tmp"));
    mkdir(target, 0777);
    snprintf(target + strlen(target), sizeof target - strlen(target), "/%s", base ? base + 1 : file);
    if ((in = open(file, O_RDONLY)) < 0) return 5;
    if ((out = open(target, O_WRONLY | O_CREAT | O_TRUNC, 0666)) < 0) { close(in); return 5; }
    while ((n = read(in, buf, sizeof buf)) > 0)
        if (write(out, buf, n) != n) { result = 5; break; }
    if (n < 0) result = 5;
    close(in);
    close(out);
    return result;
}

int ShellExecute(void *hwnd, const char *verb, const char *file, const char *params,
                 const char *dir, int show) {
    (void)hwnd; (void)show;
    if (!file || access(file, F_OK) != 0) return 2;
    if (!verb || !*verb || strcasecmp(verb, "open") == 0) return start_opener(file, params, dir);
    if (strcasecmp(verb, "print") == 0) return spool(file);
    return 31;
}

int ShellExecuteA(void *, const char *, const char *, const char *, const char *, int)
    __attribute__((alias("ShellExecute")));
