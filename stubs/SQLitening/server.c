/* Stand-in for the SQLitening server: listens on 127.0.0.1 and answers the requests that the
   client stand-in (sqlitening.c) sends after slsConnect, on the database files in its own folder
   (the client opens e.g. "database\Database.Sld" relative to it). Each connection gets its own
   process and SQLite connection, so clients share the files as SQLite allows.
   Usage: sqlitening-server [--port N] [--dir FOLDER]   (port 47011, folder . by default) */
#include <netinet/in.h>
#include <netinet/tcp.h>
#include <arpa/inet.h>
#include <signal.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/prctl.h>
#include <sys/socket.h>
#include <sys/stat.h>
#include <unistd.h>
#include "sqlitening.h"

static void serve(int fd)
{
    msg q, r;
    while (!sl_recv(fd, &q)) {
        memset(&r, 0, sizeof r);
        sl_dispatch(&q, &r);
        msg_free(&q);
        int bad = sl_send(fd, &r);
        msg_free(&r);
        if (bad) break;
    }
    msg q0 = {0}, r0 = {0};
    msg_add(&q0, "close", -2);
    sl_dispatch(&q0, &r0);
}

int main(int argc, char **argv)
{
    int port = SL_PORT, one = 1, s, c;
    const char *dir = ".";
    struct sockaddr_in a = {0};
    for (int i = 1; i + 1 < argc; i += 2) {
        if (!strcmp(argv[i], "--port")) port = atoi(argv[i + 1]);
        else if (!strcmp(argv[i], "--dir")) dir = argv[i + 1];
    }
    mkdir(dir, 0777);
    if (chdir(dir)) { perror(dir); return 1; }
    signal(SIGCHLD, SIG_IGN);
    a.sin_family = AF_INET;
    a.sin_port = htons(port);
    a.sin_addr.s_addr = htonl(INADDR_LOOPBACK);
    s = socket(AF_INET, SOCK_STREAM, 0);
    setsockopt(s, SOL_SOCKET, SO_REUSEADDR, &one, sizeof one);
    if (bind(s, (struct sockaddr *)&a, sizeof a) || listen(s, 16)) { perror("sqlitening-server"); return 1; }
    printf("sqlitening-server: 127.0.0.1:%d, folder %s\n", port, dir);
    fflush(stdout);
    for (;;) {
        if ((c = accept(s, NULL, NULL)) < 0) continue;
        if (fork() == 0) {
            prctl(PR_SET_PDEATHSIG, SIGTERM);   /* stopping the server ends its connections */
            close(s);
            setsockopt(c, IPPROTO_TCP, TCP_NODELAY, &one, sizeof one);
            serve(c);
            _exit(0);
        }
        close(c);
    }
}
