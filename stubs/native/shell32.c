/* Stand-in for the Windows DLL shell32 (ShellExecuteA): starts a file with its parameters, an
   executable directly (a .lnk written by the WScript.Shell stand-in is one), anything else through
   xdg-open. Windows paths ("\" separators, names in any case) are turned into this machine's. */
#include <dirent.h>
#include <errno.h>
#include <fcntl.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <sys/stat.h>
#include <sys/wait.h>
#include <unistd.h>

#define SE_ERR_FNF 2
#define SE_ERR_PNF 3
#define SE_ERR_ACCESSDENIED 5
#define SE_ERR_NOASSOC 31

/* Each name of the path matched without regard to case, as Windows does. */
static void pfad(const char *windows, char *ziel, size_t groesse)
{
    char rest[4096], *teil, *merker;
    size_t i;
    strncpy(rest, windows, sizeof rest - 1);
    rest[sizeof rest - 1] = 0;
    for (i = 0; rest[i]; i++)
        if (rest[i] == '\\')
            rest[i] = '/';
    ziel[0] = 0;
    if (rest[0] == '/')
        strcpy(ziel, "/");
    for (teil = strtok_r(rest, "/", &merker); teil; teil = strtok_r(NULL, "/", &merker)) {
        char ort[4096];
        const char *name = teil;
        struct stat st;
        DIR *ordner;
        struct dirent *eintrag;
        snprintf(ort, sizeof ort, "%s%s%s", ziel, (ziel[0] && ziel[strlen(ziel) - 1] != '/') ? "/" : "", teil);
        if (stat(ort, &st) != 0 && (ordner = opendir(ziel[0] ? ziel : "."))) {
            while ((eintrag = readdir(ordner)))
                if (strcasecmp(eintrag->d_name, teil) == 0) {
                    name = eintrag->d_name;
                    snprintf(ort, sizeof ort, "%s%s%s", ziel, (ziel[0] && ziel[strlen(ziel) - 1] != '/') ? "/" : "", name);
                    break;
                }
            closedir(ordner);
        }
        strncpy(ziel, ort, groesse - 1);
        ziel[groesse - 1] = 0;
    }
}

/* Splits a Windows command line at blanks; quotes hold a parameter together. */
static int zerlegen(const char *zeile, char **argv, int max, char *puffer)
{
    int anzahl = 0, inQuote = 0, neu = 1;
    for (; zeile && *zeile && anzahl < max; zeile++) {
        if (*zeile == '"') {
            inQuote = !inQuote;
            if (neu) { argv[anzahl++] = puffer; neu = 0; }
        } else if (*zeile == ' ' && !inQuote) {
            if (!neu) { *puffer++ = 0; neu = 1; }
        } else {
            if (neu) { argv[anzahl++] = puffer; neu = 0; }
            *puffer++ = *zeile;
        }
    }
    *puffer = 0;
    return anzahl;
}

int ShellExecuteA(void *hwnd, const char *operation, const char *file, const char *parameters,
                  const char *directory, int show)
{
    char datei[4096], voll[4096], ordner[4096], puffer[8192];
    char *argv[64];
    int argc = 0, rohr[2], fehler = 0;
    struct stat st;
    pid_t kind;
    (void)hwnd; (void)operation; (void)show;

    pfad(file ? file : "", datei, sizeof datei);
    if (stat(datei, &st) != 0)
        return errno == ENOENT ? SE_ERR_FNF : SE_ERR_PNF;
    if (access(datei, X_OK) == 0 && S_ISREG(st.st_mode)) {
        argv[argc++] = datei;
        argc += zerlegen(parameters, argv + argc, 62, puffer);
    } else {
        /* A full path: xdg-open would take "C:/..." for an address with the scheme "C". */
        argv[argc++] = "xdg-open";
        argv[argc++] = realpath(datei, voll) ? voll : datei;
    }
    argv[argc] = NULL;
    ordner[0] = 0;
    if (directory && *directory)
        pfad(directory, ordner, sizeof ordner);

    if (pipe(rohr) != 0)
        return SE_ERR_ACCESSDENIED;
    fcntl(rohr[1], F_SETFD, FD_CLOEXEC);
    kind = fork();
    if (kind == 0) {
        /* The grandchild runs the file, so no process is left waiting for this one. */
        if (fork() == 0) {
            if (ordner[0] && chdir(ordner) != 0) {}
            setsid();
            if (argv[0][0] == '/' || strchr(argv[0], '/'))
                execv(argv[0], argv);
            else
                execvp(argv[0], argv);
            fehler = errno;
            if (write(rohr[1], &fehler, sizeof fehler)) {}
            _exit(127);
        }
        _exit(0);
    }
    close(rohr[1]);
    if (kind > 0)
        waitpid(kind, NULL, 0);
    if (read(rohr[0], &fehler, sizeof fehler) != sizeof fehler)
        fehler = 0;
    close(rohr[0]);
    if (kind < 0)
        return SE_ERR_ACCESSDENIED;
    if (fehler)
        return argv[0] == datei ? (fehler == ENOENT ? SE_ERR_FNF : SE_ERR_ACCESSDENIED) : SE_ERR_NOASSOC;
    return 42;
}
